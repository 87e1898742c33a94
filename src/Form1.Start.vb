Imports System.ComponentModel

Partial Public Class Form1

    ''' <summary>
    ''' Start programu: splash, tytuł okna, wersje GT, skrypty SQL, źródło importu i wybory opcji.
    ''' </summary>
    Private Sub Form1_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Styl okna splasha ustawiony przed pokazaniem: jego zmiana w Load odtwarza uchwyt okna.
        Dim fm_splash As New fm_about With {.SplashTime = 2000, .FormBorderStyle = FormBorderStyle.None,
            .ShowInTaskbar = False, .MaximizeBox = False, .MinimizeBox = False}
        ' ShowDialog blocks here, so the title, login check and all combo setup below run only
        ' after the splash window has closed.
        fm_splash.ShowDialog(Me)

        Text = Reg_Proj & " " & Reg_Proj_Wersja
        ' With KeyPreview set, the form receives key events before the focused control does.
        KeyPreview = True
        ' The login check runs only when SerwisInsert is set, so without it bZalogowano is left as
        ' it is.
        If SerwisInsert Then check_login()
        WersjeGT()

        ' The script file is resolved against the application base directory rather than the
        ' working directory, so it is found however the program is started.
        SQLSkryptFile = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "CynoZaSkrypty.xml")
        SQLSkryptyTabele = New Skrypty_SQL(SQLSkryptFile, -1, False, Nothing)
        ' Script names from the XML file come first and the two fixed entries are appended after
        ' them. With N scripts in the file, the InsIdent entry sits at index N and "Własny skrypt"
        ' at N+1.
        For Each skrypt As Skrypty_SQL.WlasnySkrypt In SQLSkryptyTabele.tbl_wlasne_skrypty
            cmb_skrypt.Items.Add(skrypt.nazwa_skryptu)
        Next
        cmb_skrypt.Items.Add("Aktualizacja identyfikatorów (tabela InsIdent)")
        cmb_skrypt.Items.Add("Własny skrypt")

        ' This selects the first import source by default. Setting SelectedIndex to 0 throws if
        ' the combo has no items.
        cmb_ikt_ZrodloDanych.SelectedIndex = 0

        cmbM_RecoveryModel.Init(lk_db_RecoveyModel, False, "", False, "", False)
        cmbM_RecoveryModel.Dodaj({"SIMPLE", "FULL", "BULK_LOGGED"}, 1, -1)
        cmbM_AutoClose.Init(lk_db_AutoClose, False, "", False, "", False)
        cmbM_AutoClose.Dodaj({"Nie", "Tak"}, 1, 1)
        cmbM_CompLevel.Init(lk_db_CompatLevel, False, "", False, "", False)
        cmbM_sql_overwrite.Init(lk_sql_overwrite, False, "", False, "", False)
        cmbM_sql_overwrite.Dodaj({"Pytaj przed nadpisaniem bazy", "Nie nadpisuj istniejącej bazy", "Nadpisuj istniejącą bazę"}, 1, 1)
        cmbM_sql_backupSposob.Init(lk_sql_sposobBackup, False, "", False, "", False)
        cmbM_sql_backupSposob.Dodaj({"Backup standardowy", "Backup przez katalog backupu serwera SQL (PLUS)"}, 1, 1)
        ' sql_sposobbackup_zmiana runs on each change of the backup method.
        cmbM_sql_backupSposob.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf sql_sposobbackup_zmiana)
        cmbM_lic_dopasowanie.Init(lk_lic_dopasowanie, False, "", False, "", False)
        cmbM_lic_dopasowanie.Dodaj({"Zawiera wybrane programy", "Dokładnie wybrane programy"}, 1, 1)

        ' One label array is shared by the four copy combos, so all four offer the same
        ' replace/append choice.
        Dim zastapDopisz As String() = {"Zastąp dane w bazie docelowej", "Dopisz do danych w bazie docelowej"}
        cmbM_cpy_piecz_wyb.Init(lk_cpy_piecz_wyb, False, "", False, "", False)
        cmbM_cpy_piecz_wyb.Dodaj(zastapDopisz, 1, 1)
        cmbM_cpy_schim_wyb.Init(lk_cpy_sch_im_wyb, False, "", False, "", False)
        cmbM_cpy_schim_wyb.Dodaj(zastapDopisz, 1, 1)
        cmbM_cpy_GratTr_wyb.Init(lk_cpy_Grat_Tresci, False, "", False, "", False)
        cmbM_cpy_GratTr_wyb.Dodaj(zastapDopisz, 1, 1)
        cmbM_cpt_GratSkl_wyp.Init(lk_cpy_Grat_SkladPlac, False, "", False, "", False)
        cmbM_cpt_GratSkl_wyp.Dodaj(zastapDopisz, 1, 1)

        cmbM_crx_Status.Init(lk_crx_StatusWzorcow, True, "dowolny", False, "", False)
        cmbM_crx_Status.Dodaj({"Niezablokowane", "Zablokowane"}, 1, -2)
        ' CRX_refresh_wzorce is the callback for both the status combo and the source selector
        ' below, so changing either filter refreshes the template list.
        cmbM_crx_Status.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf CRX_refresh_wzorce)
        cmbM_crx_mpp.Init(lk_crx_mpp_jezyk, False, "", False, "", False)
        cmbM_crx_mpp.Dodaj({"Tekst wg języka wzorca", "Zawsze tekst polski", "Pomiń wzorce w innym języku niż polski"}, 1, 1)
        cmbM_crx_jpk.Init(lk_CRX_JPKVAT_towary, False, "", False, "", False)
        cmbM_crx_jpk.Dodaj({"Pod kodem PKWiU/CN", "Pod symbolem towaru", "Pod nazwą towaru"}, 1, 1)

        _importTypeBox.Init(lk_ikt_RodzajImportu, False, "", False, "", False)
        _importTypeBox.Dodaj({"Towary", "Stany magazynowe", "Kontrahenci", "Rozrachunki"}, 1, -1)
        _importTypeBox.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf ikt_rodzajImportu_Zmiana)
        ' This combo gets only a change callback here; no items are added at this point.
        cmbM_ikt_SynchKhTw.Init(lk_ikt_SynchroTwRozKh, False, "", False, "", False)
        cmbM_ikt_SynchKhTw.DodajUruchomienieProceduryPoZmianieWyboru(AddressOf ikt_rodzajSynchronizacji_Zmiana)

        ' Each Id equals its array index, so ProgramyGT must hold at least five slots. The
        ' Terminator declaration selector relies on this by using ids 1 to 3 for the same
        ' programs.
        ProgramyGT(0) = New Wybor_Opcji.StrDaneOpcjiPozycje With {.Id = 0, .Nazwa = "Subiekt GT"}
        ProgramyGT(1) = New Wybor_Opcji.StrDaneOpcjiPozycje With {.Id = 1, .Nazwa = "Rachmistrz GT"}
        ProgramyGT(2) = New Wybor_Opcji.StrDaneOpcjiPozycje With {.Id = 2, .Nazwa = "Rewizor GT"}
        ProgramyGT(3) = New Wybor_Opcji.StrDaneOpcjiPozycje With {.Id = 3, .Nazwa = "Gratyfikant GT"}
        ProgramyGT(4) = New Wybor_Opcji.StrDaneOpcjiPozycje With {.Id = 4, .Nazwa = "Gestor GT"}
        opc_programyGT.Init(lk_lic_prg, "Wybierz programy do zaznaczenia", ProgramyGT, False, "")

        ' These source ids start at 2, not 0, so they do not match their array positions.
        ZrodloCRXGT(0) = New Wybor_Opcji.StrDaneOpcjiPozycje With {.Id = 2, .Nazwa = "Własny"}
        ZrodloCRXGT(1) = New Wybor_Opcji.StrDaneOpcjiPozycje With {.Id = 3, .Nazwa = "Zewnętrzny"}
        opc_crx_zrodlo.Init(lk_crx_ZrodloWzorce, "Wybierz", ZrodloCRXGT, True, "dowolny")
        opc_crx_zrodlo.ZaznaczID(-1, True)
        opc_crx_zrodlo.DodajUruchomienieProceduryPoKliknieciu(AddressOf CRX_refresh_wzorce)

        ' Ids follow the array index. For example, a three-element array yields ids 0, 1 and 2,
        ' labelled "Zmiany BO typu 0" to "Zmiany BO typu 2".
        For i As Integer = 0 To BoElemHistUsun.Length - 1
            BoElemHistUsun(i) = New Wybor_Opcji.StrDaneOpcjiPozycje With {.Id = i, .Nazwa = "Zmiany BO typu " & i.ToString}
        Next
        opc_bo_hist_usun.Init(lb_historia_bo_elementy, "Wybierz", BoElemHistUsun, False, "")

        opc_cpy_anal_wyb.Init(lk_cpy_Rew_AnalCpy, "Wybierz Schematy", {
            New Wybor_Opcji.StrDaneOpcjiPozycje With {.Id = 1, .Nazwa = "Pracownicy"},
            New Wybor_Opcji.StrDaneOpcjiPozycje With {.Id = 2, .Nazwa = "Magazyny"},
            New Wybor_Opcji.StrDaneOpcjiPozycje With {.Id = 3, .Nazwa = "Kasy gotówkowe"},
            New Wybor_Opcji.StrDaneOpcjiPozycje With {.Id = 4, .Nazwa = "Rachunki bankowe podmiotu"}}, False, "")
        ' Terminator controls are initialised last, after the login check, so TermGCLaduj can read
        ' group and feature lists when a connection is available.
        TerminatorInit()
    End Sub

    ''' <summary>
    ''' Okno logu (result) działa na własnym wątku; po jego zamknięciu bgwLogResult_work = False.
    ''' </summary>
    Private Sub bgwLogResult_DoWork(sender As Object, e As DoWorkEventArgs) Handles bgwLogResult.DoWork
        ' The result window is created on the BackgroundWorker thread and ShowDialog blocks that
        ' thread. _cancelState stays reachable from other code while the window is open.
        _cancelState = New result
        _cancelState.pg1.Visible = True
        _cancelState.bt_przerwij.Visible = True
        _cancelState.ShowDialog()
        ' The flag is cleared only after the window closes. bt_terminator_wykonaj refuses to start
        ' while it is still True.
        bgwLogResult_work = False
    End Sub

End Class
