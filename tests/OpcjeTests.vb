''' <summary>
''' Tests the selection helpers ComboMenuBox, Wybor_Opcji and ComboBoxData, which show their current
''' choice in a LinkLabel or ComboBox. PerformClick on a menu item stands for a user choice, while
''' Wybierz and ZaznaczID calls stand for choices made in code. The tests check that registered
''' callbacks fire only for user choices. In these menus index 0 is the any entry and the items
''' follow in data order, so Items(2) is id 2.
''' </summary>
Public Class OpcjeTests
    ' trigger_Load: "dowolny" ma id -2, wybór użytkownika z menu ustawia id i tekst linku, potem procedury
    <Fact>
    Public Sub ComboMenuBox_DowolnyIWyborUzytkownika()
        Dim lk As New LinkLabel, box As New ComboMenuBox, wywolania As Integer
        Assert.True(box.Init(lk, True, "dowolny", False, "(brak)", False))
        Assert.True(box.Dodaj(New String() {"włączony", "wyłączony"}, 1, -2))
        box.WybierzDowolny()
        ' Registered after WybierzDowolny, so that programmatic choice is not counted; the menu
        ' click below must run it exactly once.
        box.DodajUruchomienieProceduryPoZmianieWyboru(Function() As Boolean
                                                          wywolania += 1
                                                          Return True
                                                      End Function)
        Assert.True(box.WybranaOpcjaDowolny)
        Assert.Equal("dowolny", lk.Text)
        Assert.Equal(0, wywolania)
        ' Menu index 0 is the any entry, so Items(2) is the second option, id 2, and clicking it
        ' replaces the any choice.
        box.menu.Items(2).PerformClick()
        Assert.Equal(2, box.WybraneId)
        Assert.False(box.WybranaOpcjaDowolny)
        Assert.Equal("wyłączony", lk.Text)
        Assert.Equal(1, wywolania)
    End Sub

    ' Form1.ListaPodmiotow (poziom zgodności): Czysc i Dodaj z własnym id; id bez pozycji nie wybiera nic
    <Fact>
    Public Sub ComboMenuBox_WlasneIdICzysc()
        Dim box As New ComboMenuBox
        box.Czysc()
        box.Dodaj("2019", 150, True, Nothing, "")
        box.Dodaj("2022", 160, True, Nothing, "")
        ' Options have been added but none chosen yet, so the box is still waiting for a choice.
        Assert.True(box.CzekaNaWybor)
        box.WybierzOpcjeID(160)
        Assert.Equal(160, box.WybraneId)
        box.Czysc()
        box.Dodaj("2019", 150, True, Nothing, "")
        ' -1 matches no added id, so the box keeps waiting and does not fall back to 150.
        box.WybierzOpcjeID(-1)
        Assert.True(box.CzekaNaWybor)
        Assert.NotEqual(150, box.WybraneId)
    End Sub

    Private Shared Function Kategorie() As DataTable
        Dim dt As New DataTable
        dt.Columns.Add("kat_Id", GetType(Integer))
        dt.Columns.Add("kat_nazwa", GetType(String))
        For i As Integer = 1 To 3
            dt.Rows.Add(i, "K" & i)
        Next
        Return dt
    End Function

    ' Form1.KopiowanieDanychOpcje, KopiowanieDanych i CpyKopiujDane: ZaznaczID(-1) zaznacza wszystko z "Wszystkie"; odznaczenie pozycji przez użytkownika daje filtr IN (...)
    <Fact>
    Public Sub WyborOpcji_WszystkieIOdznaczenie()
        Dim lk As New LinkLabel, opc As New Wybor_Opcji, klik As Integer
        Assert.True(opc.Init(lk, "Wybierz kategoire", Kategorie(), "kat_Id", "kat_nazwa", True, "Wszystkie", False, New ToolTip, False))
        opc.ZaznaczID(-1, True)
        opc.DodajUruchomienieProceduryPoKliknieciu(Sub() klik += 1)
        Assert.True(opc.IsDowolneChecked())
        Assert.True(opc(2))
        Assert.Equal("Wszystkie", lk.Text)
        ' Unticking id 2 also unticks the any entry and leaves ids 1 and 3. ZaznaczoneIdSQLStr
        ' joins those with commas, ready for an IN list.
        opc.menu.Items(2).PerformClick()
        Assert.Equal(1, klik)
        Assert.False(opc.IsDowolneChecked)
        Assert.False(opc(2))
        Assert.True(opc(3))
        Assert.Equal("1,3", opc.ZaznaczoneIdSQLStr)
        Dim nowy As New Wybor_Opcji
        nowy.Init(New LinkLabel, "t", Kategorie(), "kat_Id", "kat_nazwa", True, "Wszystkie", False, Nothing, False)
        ' The array of selected ids carries a choice over into a second list built from the same
        ' data.
        nowy.ZaznaczID(opc.ZaznaczoneID)
        Assert.Equal(New Integer() {1, 3}, nowy.ZaznaczoneID)
    End Sub

    ' Form1.KopiowanieDanychOpcje (płace): ZaznaczID(-2) zaznacza tylko "Wszystkie" - kopiowane jest wszystko; zdjęcie go zostawia pusty wybór
    <Fact>
    Public Sub WyborOpcji_TylkoDowolny()
        Dim lk As New LinkLabel, opc As New Wybor_Opcji
        opc.Init(lk, "Wybierz Składniki", Kategorie(), "kat_Id", "kat_nazwa", True, "Wszystkie", False, Nothing, False)
        ' With only the any entry ticked, the indexer still reports id 3 as ticked and
        ' ZaznaczoneID is not empty. Clicking the any entry off empties the choice, and the link
        ' shows the title text again.
        opc.ZaznaczID(-2, True)
        Assert.True(opc.IsDowolneChecked)
        Assert.True(opc(3))
        Assert.NotEmpty(opc.ZaznaczoneID)
        opc.menu.Items(0).PerformClick()
        Assert.Empty(opc.ZaznaczoneID)
        Assert.Equal("Wybierz Składniki", lk.Text)
    End Sub

    ' Form1.KopiowanieDanych, SkutekMagSfera i SqlBazyOpcje: lista bez Init nie ma wyboru, Zakoncz jest bezpieczne; id 0 jest zwykłą pozycją (bity ProgramyGT)
    <Fact>
    Public Sub WyborOpcji_BezInitIIdZero()
        Dim pusty As New Wybor_Opcji
        Assert.Empty(pusty.ZaznaczoneID)
        Assert.False(pusty(1))
        ' Calling Zakoncz on a list that never got Init must not throw.
        pusty.Zakoncz()
        Dim prg As New Wybor_Opcji
        prg.Init(New LinkLabel, "Wybierz programy", {New Wybor_Opcji.StrDaneOpcjiPozycje With {.Id = 0, .Nazwa = "Rachmistrz"}, New Wybor_Opcji.StrDaneOpcjiPozycje With {.Id = 1, .Nazwa = "Rewizor"}}, False, "")
        ' Id 0 is an ordinary item, so -1 ticks it as well, giving 0,1. The any flag stays off
        ' with this Init.
        prg.ZaznaczID(-1, True)
        Assert.Equal("0,1", prg.ZaznaczoneIdSQLStr)
        Assert.False(prg.IsDowolneChecked)
    End Sub

    ' Form1.WersjeGT: lista pokazuje tekst wersji, nie parę tekst/wartość
    <Fact>
    Public Sub ComboBoxData_PokazujeTekst()
        Dim cmb As New ComboBox
        Dim d As New ComboBoxData(cmb)
        d.Add("1.87 (1.8700.0.6773) z 2026-01-26", 8700)
        Assert.Equal("1.87 (1.8700.0.6773) z 2026-01-26", cmb.GetItemText(cmb.Items(0)))
    End Sub
End Class
