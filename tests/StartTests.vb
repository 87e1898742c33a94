Imports System.Reflection
Imports System.ComponentModel

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class StartTests
    ''' <summary>
    ''' Covers public and non-public instance members, so Pole reaches private fields and
    ''' properties.
    ''' </summary>
    Private Const Wszystko As BindingFlags = BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance

    ''' <summary>
    ''' Tries a property first and falls back to a field of the same name. A name that is neither
    ''' makes GetField return Nothing, and the call then throws.
    ''' </summary>
    Private Shared Function Pole(f As Form1, nazwa As String) As Object
        Dim p = GetType(Form1).GetProperty(nazwa, Wszystko)
        If p IsNot Nothing Then Return p.GetValue(f)
        Return GetType(Form1).GetField(nazwa, Wszystko).GetValue(f)
    End Function

    <Fact>
    Public Sub Start_DomyslnaInstancja_UstawiaOknoSkryptyIWybory()
        ' Uses the shared default instance and shows it; DoEvents lets the load code run before
        ' the checks. Finally only hides the form, so the instance stays usable.
        Dim f As Form1 = CynoZa.My.MyProject.Forms.Form1
        f.Show()
        Application.DoEvents()
        Try
            Assert.StartsWith(f.Reg_Proj, f.Text)
            Assert.True(f.KeyPreview)
            Assert.True(f.cmb_ExtProp_GTWer.Items.Count > 0)
            Dim n = f.cmb_skrypt.Items.Count
            ' The two fixed entries are expected at the end of the script list, after whatever
            ' entries come before them.
            Assert.Equal("Aktualizacja identyfikatorów (tabela InsIdent)", f.cmb_skrypt.Items(n - 2))
            Assert.Equal("Własny skrypt", f.cmb_skrypt.Items(n - 1))
            Assert.Equal(0, f.cmb_ikt_ZrodloDanych.SelectedIndex)
            Assert.Equal(1, CType(Pole(f, "cmbM_AutoClose"), ComboMenuBox).WybraneId)
            ' Wybór rodzaju importu przez użytkownika uruchamia ikt_rodzajImportu_Zmiana
            Dim rodzaj = CType(Pole(f, "_importTypeBox"), ComboMenuBox)
            ' The menu click stands for a user choice, which is what sets the selected import
            ' number and the link text.
            rodzaj.menu.Items(3).PerformClick()
            Assert.Equal(3S, f.IKT_rb_Num_Wybrany)
            Assert.Equal("Ustal kontrahenta wg symbolu", f.lk_ikt_SynchroTwRozKh.Text)
            ' PLUS: backup przez katalog serwera wraca do sposobu 1 w wersji DEMO
            Dim backup = CType(Pole(f, "cmbM_sql_backupSposob"), ComboMenuBox)
            backup.menu.Items(1).PerformClick()
            Assert.Equal(1, backup.WybraneId)
        Finally
            f.Hide()
        End Try
    End Sub

    <Fact>
    Public Sub OknoLogu_OtwieraSieIZamkniecieKonczyOczekiwanie()
        Dim f As New Form1
        Dim bgw As New BackgroundWorker
        GetType(Form1).GetProperty("bgwLogResult", Wszystko).SetValue(f, bgw)
        GetType(Form1).GetField("bgwLogResult_work", Wszystko).SetValue(f, True)
        bgw.RunWorkerAsync()
        Dim okno As result = Nothing
        ' Polls up to 100 times at 100 ms each, about 10 seconds, for the log window to appear in
        ' _cancelState and finish initialising.
        For i = 1 To 100
            okno = Pole(f, "_cancelState")
            If okno IsNot Nothing AndAlso okno.InitOK Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.True(okno.InitOK)
        ' The window is closed through Invoke so that Close runs on the thread that created it.
        ' The flag is then polled for up to 5 seconds.
        okno.Invoke(New MethodInvoker(AddressOf okno.Close))
        For i = 1 To 50
            If Not CBool(Pole(f, "bgwLogResult_work")) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.False(CBool(Pole(f, "bgwLogResult_work")))
    End Sub
End Class
