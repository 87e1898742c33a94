''' <summary>
''' Tests Form1's SQL helpers and handlers without a reachable server. UI tests run on an STA thread
''' through NaWatkuSTA, which rethrows the thread's exception on the test thread. ZamykajOkna closes
''' message boxes a handler opens, optionally recording their titles. BezSerwera yields a form that
''' passes its logged-in checks, but whose connections fail at once. Private fields and handlers are
''' reached by reflection.
''' </summary>
Public Class Form1SqlTests

    ''' <summary>
    ''' Clipboard access and several WinForms controls need a single-threaded apartment. The
    ''' exception is captured inside the thread and thrown again after Join, so the test runner sees
    ''' the assertion failure instead of losing it on the worker thread.
    ''' </summary>
    Private Shared Sub NaWatkuSTA(akcja As Action)
        Dim blad As Exception = Nothing
        Dim t As New Threading.Thread(Sub()
                                Try
                                    akcja()
                                Catch ex As Exception
                                    blad = ex
                                End Try
                            End Sub)
        t.SetApartmentState(Threading.ApartmentState.STA)
        t.Start()
        t.Join()
        If blad IsNot Nothing Then Throw blad
    End Sub

    ' Zamyka komunikaty (MsgBox) otwarte w trakcie akcji, żeby test nie czekał na użytkownika;
    ' tytuły zamkniętych okien trafiają do listy, gdy jest podana.
    Private Shared Sub ZamykajOkna(f As Form, akcja As Action, Optional tytuly As List(Of String) = Nothing)
        ' A WinForms timer ticks through the thread's message loop, so it fires while a modal box
        ' is pumping messages. Each tick copies OpenForms to an array first, because closing a
        ' form changes the collection during enumeration.
        Dim tm As New Windows.Forms.Timer With {.Interval = 200}
        AddHandler tm.Tick, Sub()
                                Dim okna(Application.OpenForms.Count - 1) As Form
                                CType(Application.OpenForms, Collections.ICollection).CopyTo(okna, 0)
                                For Each o As Form In okna
                                    ' In a single-line If, both statements after the colon belong
                                    ' to Then, so the tested form itself is neither recorded nor
                                    ' closed.
                                    If o IsNot f Then tytuly?.Add(o.Text) : o.Close()
                                Next
                            End Sub
        tm.Start()
        Try
            akcja()
        Finally
            ' Disposing stops the timer, so boxes opened after the action stay open.
            tm.Dispose()
        End Try
    End Sub

    ' Formularz po zalogowaniu, którego połączenia od razu się nie udają (nazwa serwera dłuższa niż 128 znaków)
    Private Shared Function BezSerwera() As Form1
        Dim f As New Form1
        f.tx_SqlSrv.Text = New String("x"c, 129)
        f.bZalogowanoSQL = True
        ' bZalogowano is private and is set by reflection; together with bZalogowanoSQL it lets
        ' handlers pass their logged-in checks.
        GetType(Form1).GetField("bZalogowano", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(f, True)
        Return f
    End Function

    <Fact>
    Public Sub DtWynikSQLClear_ZKolumnamiDajeWiadomoscIBlad_BezKolumnPusta()
        Dim f As New Form1
        f.SqlResultTable.Columns.Add("x")
        f.SqlResultTable.Rows.Add("a")
        ' True rebuilds the table with just Wiadomość as String and iBlad as Integer, dropping the
        ' old column and rows; False leaves no columns.
        f.DtWynikSQLClear(True)
        Assert.Equal(0, f.SqlResultTable.Rows.Count)
        Assert.Equal(2, f.SqlResultTable.Columns.Count)
        Assert.Equal(GetType(String), f.SqlResultTable.Columns("Wiadomość").DataType)
        Assert.Equal(GetType(Integer), f.SqlResultTable.Columns("iBlad").DataType)
        f.DtWynikSQLClear(False)
        Assert.Equal(0, f.SqlResultTable.Columns.Count)
    End Sub

    <Fact>
    Public Sub CopySqlParameters_KlonujeWTejSamejKolejnosci()
        Dim src = {New SqlClient.SqlParameter("@P1", 5), New SqlClient.SqlParameter("@P2", "a")}
        Dim cmd As New SqlClient.SqlCommand, cmd2 As New SqlClient.SqlCommand
        cmd.Parameters.AddRange(src)
        Dim dst As SqlClient.SqlParameter() = Nothing
        Dim f As New Form1
        ' dst is created by the method through its ByRef parameter, holding one clone per source
        ' parameter in source order.
        f.CopySqlParameters(src, dst)
        Assert.Equal(2, dst.Length)
        Assert.Equal("@P2", dst(1).ParameterName)
        Assert.Equal("a", dst(1).Value)
        Assert.NotSame(src(0), dst(0))
        ' Klon nie należy do kolekcji cmd, więc drugie polecenie go przyjmuje.
        cmd2.Parameters.AddRange(dst)
    End Sub

    <Fact>
    Public Sub KopiujGridDoSchowka_WidoczneKolumnyTabulatorem_NaglowekNaZadanie()
        NaWatkuSTA(Sub()
                       Dim f As New Form1
                       Dim dt As New DataTable
                       dt.Columns.Add("Numer") : dt.Columns.Add("Ukryta") : dt.Columns.Add("Data")
                       dt.Rows.Add("FS 1", "x", "2024-01-02")
                       f.grid_test.DataSource = dt
                       ' A hidden grid column must be skipped in the copied text.
                       f.grid_test.Columns("Ukryta").Visible = False
                       Assert.True(f.kopiuj_grid_do_schowka(f.grid_test, True))
                       ' Cells are joined by tabs and each row, including the header row, ends
                       ' with CRLF.
                       Assert.Equal("Numer" & vbTab & "Data" & vbCrLf & "FS 1" & vbTab & "2024-01-02" & vbCrLf, Clipboard.GetText)
                       Assert.True(f.kopiuj_grid_do_schowka(f.grid_test, False))
                       Assert.Equal("FS 1" & vbTab & "2024-01-02" & vbCrLf, Clipboard.GetText)
                   End Sub)
    End Sub

    <Fact>
    Public Sub SqlWykonajBaza_BezSerwera_ZbiorczoWpisujeBladDoWyniku()
        NaWatkuSTA(Sub()
                       Dim f As New Form1
                       ' Server "address,port" syntax pointing at port 1 on the loopback address,
                       ' where the connection is expected to fail.
                       f.tx_SqlSrv.Text = "127.0.0.1,1"
                       f.DtWynikSQLClear(True)
                       Dim ok As Boolean = True
                       ZamykajOkna(f, Sub() ok = f.sql_wykonaj_baza(Form1.RodzajRaportowaniaZakonczenia.Brak, Form1.RodzajBlokadyBazy.BrakBlokadyBazy, False, f.bt_db_AutoClose, "master", "Firma", "SELECT 1", "", "", True, True, True, True))
                       Assert.False(ok)
                       ' Row 0 reports the database with BŁĄD, and row 1 carries the indented
                       ' connection error with iBlad 1.
                       Assert.Equal("Baza SQL: Firma.....BŁĄD", f.SqlResultTable.Rows(0)("Wiadomość"))
                       Assert.Equal("   Błąd połączenia z serwerem SQL", f.SqlResultTable.Rows(1)("Wiadomość"))
                       Assert.Equal(1, f.SqlResultTable.Rows(1)("iBlad"))
                       ' Without the database row (batch shrink) the table holds only the last call's error
                       For i As Integer = 1 To 2
                           ' Called twice so that rows left over from an earlier call would show
                           ' up in the count below.
                           ZamykajOkna(f, Sub() f.sql_wykonaj_baza(Form1.RodzajRaportowaniaZakonczenia.Brak, Form1.RodzajBlokadyBazy.BrakBlokadyBazy, False, f.bt_shrink, "master", "Firma", "SELECT 1", "", "", False, True, False, True))
                       Next
                       Assert.Equal(1, f.SqlResultTable.Rows.Count)
                   End Sub)
    End Sub

    <Fact>
    Public Sub OdswiezDaneBazySQL_PustaNazwa_ZerujeEtykiety()
        Dim f As New Form1
        f.lb_db_Status.Text = "Status bazy: ONLINE"
        ' An empty database name resets the status and size labels to their bare captions.
        f.OdswiezDaneBazySQL("", True)
        Assert.Equal("Status bazy:", f.lb_db_Status.Text)
        Assert.Equal("Rozmiar bazy:", f.lb_db_RozmiarBazy.Text)
    End Sub

    <Fact>
    Public Sub UstawInfoAbo_WersjaDemoUkrywaAbonament()
        Dim f As New Form1
        ' On a fresh form the subscription label ends up hidden.
        f.UstawInfoAbo(Today)
        Assert.False(f.lb_Abonament.Visible)
    End Sub

    <Fact>
    Public Sub TermKhPozostaw_ZaleznyOdFirmISwojegoZnacznika()
        Dim f As New Form1
        f.ch_term_FirmySGT.Enabled = True : f.ch_term_FirmySGT.Checked = True
        ' The "keep" checkbox follows the main checkbox. Its "choose" link stays disabled while
        ' "keep" itself is unchecked.
        f.term_KhPozostawGCZmiana()
        Assert.True(f.ch_term_FirmySGT_Pozostaw.Enabled)
        Assert.False(f.lk_term_FirmySGT_PozostawGCWybierz.Enabled)
        f.ch_term_FirmySGT.Checked = False
        f.term_KhPozostawGCZmiana()
        Assert.False(f.ch_term_FirmySGT_Pozostaw.Enabled)
    End Sub

    <Fact>
    Public Sub UKZaznacz_KopieZWersjiIWersjaBazy()
        Dim f As New Form1
        f.DTGridSQL = New DataTable
        f.DTGridSQL.Columns.Add("Zaznacz", GetType(Boolean)) : f.DTGridSQL.Columns.Add("Nazwa_Podmiotu") : f.DTGridSQL.Columns.Add("pd_Wersja")
        f.DTGridSQL.Rows.Add(False, "Firma (kopia z wersji 1.86)", "1.87")
        f.DTGridSQL.Rows.Add(False, "Firma (kopia z wersji 1.85)", "1.86")
        f.DTGridSQL.Rows.Add(False, "Firma 1.86", "1.87")
        f.tx_UK_kopia_z_wersji.Text = "1.86"
        ' With copy version 1.86, only row 0 matches, by its name. Row 1 names a 1.85 copy and row
        ' 2 has 1.86 in its name but not as a copy.
        f.bt_UK_Zaznacz_Click(Nothing, Nothing)
        Assert.True(CBool(f.DTGridSQL.Rows(0)("Zaznacz")))
        Assert.False(CBool(f.DTGridSQL.Rows(1)("Zaznacz")) OrElse CBool(f.DTGridSQL.Rows(2)("Zaznacz")))
        f.tx_UK_kopia_z_wersji.Text = ""
        f.tx_UK_wersja.Text = "1.86"
        ' With the copy filter empty, the version field selects by pd_Wersja, so row 1 becomes
        ' checked.
        f.bt_UK_Zaznacz_Click(Nothing, Nothing)
        Assert.True(CBool(f.DTGridSQL.Rows(1)("Zaznacz")))
    End Sub

    <Fact>
    Public Sub Log_PiszeDoOknaResult()
        NaWatkuSTA(Sub()
                       Dim f As New Form1
                       Dim r As New result
                       r.Show()
                       ' Processes the messages queued by Show before the log calls write to the
                       ' window.
                       Application.DoEvents()
                       GetType(Form1).GetField("_cancelState", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(f, r)
                       f.LogResult("abc ")
                       f.LogResultRTF("<b>def</b>")
                       f.LogProcent(40)
                       ' The RTF call's tags are not shown as text, and its "def" is appended
                       ' after "abc ".
                       Assert.Equal("abc def", r.tx_Opis.Text.Trim)
                       Assert.Equal(40, r.pg1.Value)
                       ' LogPrzyciski ends the run by showing the close button.
                       f.LogPrzyciski()
                       Assert.True(r.bt_zamknij.Visible)
                       r.Close()
                   End Sub)
    End Sub

    ' Odtwarzanie bazy: nazwa różniąca się od istniejącej tylko wielkością liter pyta o nadpisanie
    <Fact>
    Public Sub Restore_NazwaInnaWielkoscLiter_PytaONadpisanie()
        NaWatkuSTA(Sub()
                       Dim f As Form1 = BezSerwera(), tytuly As New List(Of String)
                       ' The existing database and the typed name differ only in case.
                       f.bazy.Columns.Add("name") : f.bazy.Rows.Add("Firma")
                       f.tx_db_nazwa_bazy.Text = "firma"
                       ZamykajOkna(f, Sub()
                                          Try
                                              ' The handler may throw through reflection after the
                                              ' question once the connection fails. The test only
                                              ' checks that a "Pytanie" box appeared.
                                              GetType(Form1).GetMethod("bt_restore_Click", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {Nothing, EventArgs.Empty})
                                          Catch ex As Reflection.TargetInvocationException
                                          End Try
                                      End Sub, tytuly)
                       Assert.Contains("Pytanie", tytuly)
                   End Sub)
    End Sub

    ' Kompaktowanie i reindeksacja jednej bazy, zajęte licencje: połączenie, którego nie da się otworzyć, kończy się komunikatem błędu bez wyjątku
    <Fact>
    Public Sub ShrinkReindexLicencje_BazaNieOtwieraSie_KoniecZKomunikatem()
        NaWatkuSTA(Sub()
                       Dim f As Form1 = BezSerwera(), tytuly As New List(Of String)
                       f.podmioty.Columns.Add("pd_licEmail") : f.podmioty.Rows.Add("Firma")
                       f.cmb_db_SqlBaza.Items.Add("Firma") : f.cmb_pdm5_TestDane.Items.Add("Firma")
                       ' Selecting a database fires handlers that try to read it and may show
                       ' boxes, so they are wrapped too.
                       ZamykajOkna(f, Sub() f.cmb_db_SqlBaza.SelectedIndex = 0)
                       ZamykajOkna(f, Sub() f.cmb_pdm5_TestDane.SelectedIndex = 0)
                       For Each przycisk In {"bt_shrink_Click", "db_reindex_Click", "bt_lic_sgt_Click"}
                           tytuly.Clear()
                           ZamykajOkna(f, Sub() GetType(Form1).GetMethod(przycisk, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {Nothing, EventArgs.Empty}), tytuly)
                           ' Each of the three handlers must report its failure with at least one
                           ' box.
                           Assert.NotEmpty(tytuly)
                       Next
                       ' The private operation flag must be back to False after all three
                       ' failures, or the form would stay marked as busy.
                       Assert.False(GetType(Form1).GetField("WTrakcieOperacji", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f))
                   End Sub)
    End Sub

    ' Kopiowanie danych: nieudany odczyt list nowej firmy źródłowej nie zostawia wyboru z poprzedniej
    <Fact>
    Public Sub KopiowanieZmianaZrodla_BladOdczytuCzysciWybor()
        NaWatkuSTA(Sub()
                       Dim f As Form1 = BezSerwera()
                       For Each c In {"pd_Wersja", "pd_licEmail"} : f.podmioty.Columns.Add(c) : Next
                       For Each c In {"pd_TypKsiegowosci", "pd_TypKadr"} : f.podmioty.Columns.Add(c, GetType(Integer)) : Next
                       f.podmioty.Rows.Add("1.8700", "Firma", 3, 1)
                       Dim kat As New DataTable
                       kat.Columns.Add("kat_Id", GetType(Integer)) : kat.Columns.Add("kat_nazwa")
                       kat.Rows.Add(5, "Stara")
                       Dim stary As New Wybor_Opcji
                       ' A picker with category 5 checked stands for the selection kept from the
                       ' previous source firm.
                       stary.Init(f.lk_cpy_Kategorie, "Wybierz kategoire", kat, "kat_Id", "kat_nazwa", True, "Wszystkie", False, f.ToolTip1, False)
                       stary.ZaznaczID(5, True)
                       Dim pole = GetType(Form1).GetField("opc_cpy_Kat", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                       pole.SetValue(f, stary)
                       f.cmb_cpy_pdm_src.Items.Add("Firma")
                       ZamykajOkna(f, Sub() f.cmb_cpy_pdm_src.SelectedIndex = 0)
                       ' Switching the source while reads fail must leave the stored picker with
                       ' no checked ids.
                       Assert.Empty(CType(pole.GetValue(f), Wybor_Opcji).ZaznaczoneID)
                   End Sub)
    End Sub
End Class
