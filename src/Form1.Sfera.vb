Imports System.Data.SqlClient
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens a closed company connection. False for Nothing, or when it does not open (reported through blad).
    ''' </summary>
    Private Function UstawSQL(ByVal conn As SqlConnection) As Boolean
        If conn Is Nothing Then Return False
        Try
            If conn.State <> ConnectionState.Open Then conn.Open()
            Return True
        Catch ex As Exception
            blad("Błąd połączenia z bazą danych: " & conn.Database, ex, Nothing, Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Starts Subiekt GT, or Navireo when CzyNavireo, on the company database of conn and returns it in oSGT or oNav.
    ''' Tytul goes before the error messages, Pytanie is the caption of the Navireo operator dialog.
    ''' </summary>
    Private Function StartSferaSubGTNav(ByVal conn As SqlConnection, ByRef oGT As InsERT.GT, ByRef oSGT As InsERT.Subiekt, ByRef oNav As InsERT.Navireo, ByVal CzyNavireo As Boolean, ByVal Tytul As String, ByVal Pytanie As String) As Boolean
        Dim prog As Object = StartSferaGT(conn, oGT, InsERT.ProduktEnum.gtaProduktSubiekt, CzyNavireo, Tytul, Pytanie)
        If CzyNavireo Then oNav = prog Else oSGT = prog
        Return prog IsNot Nothing
    End Function

    ''' <summary>
    ''' The same for Rewizor GT; CzyZrodlo tells the source company from the target in the messages.
    ''' </summary>
    Private Function StartSferaRewGTNav(ByVal conn As SqlConnection, ByRef oGT As InsERT.GT, ByRef oRew As InsERT.Rewizor, ByRef oNav As InsERT.Navireo, ByVal CzyNavireo As Boolean, ByVal CzyZrodlo As Boolean) As Boolean
        Dim podmiot As String = "Podmiot " & If(CzyZrodlo, "źródłowy", "docelowy")
        Dim prog As Object = StartSferaGT(conn, oGT, InsERT.ProduktEnum.gtaProduktRewizor, CzyNavireo, podmiot & NewLine(1), "Wybierz użytkownika do zalogowania się do Navireo (" & podmiot & ")")
        If CzyNavireo Then oNav = prog Else oRew = prog
        Return prog IsNot Nothing
    End Function

    ''' <summary>
    ''' Sets GT to the server and login of the main SQL connection and the database of conn. Navireo first asks for
    ''' its operator (fm_SferaUser); the other programs log in the active user with the lowest uz_Id, as the
    ''' import of settlements does (Form1.WczytajRozrachunki). Nothing when cancelled or failed.
    ''' </summary>
    Private Function StartSferaGT(ByVal conn As SqlConnection, ByRef oGT As InsERT.GT, ByVal Produkt As InsERT.ProduktEnum, ByVal CzyNavireo As Boolean, ByVal Tytul As String, ByVal Pytanie As String) As Object
        oGT = New InsERT.GT
        oGT.Produkt = If(CzyNavireo, InsERT.ProduktEnum.gtaProduktNavireo, Produkt)
        oGT.Serwer = tx_SqlSrv.Text.Trim
        oGT.Baza = conn.Database
        If ch_sqlauth.Checked Then
            oGT.Autentykacja = InsERT.AutentykacjaEnum.gtaAutentykacjaWindows
        Else
            oGT.Autentykacja = InsERT.AutentykacjaEnum.gtaAutentykacjaMieszana
            oGT.Uzytkownik = tx_SqlLogin.Text.Trim
            oGT.UzytkownikHaslo = tx_SqlPasswd.Text.Trim
        End If
        If CzyNavireo Then
            Dim DTUsr As New DataTable
            Using fm As New fm_SferaUser
                fm.lb_ikt_pdm_usr_Sfera.Text = Pytanie
                If Not UstawComboBoxGTUsers(conn, DTUsr, fm.cmb_ikt_pdm_usr_Sfera) Then Return Nothing
                fm.ShowDialog(Me)
                If fm.Cancel OrElse fm.cmb_ikt_pdm_usr_Sfera.SelectedIndex < 0 Then Return Nothing
                oGT.Operator = DTUsr.Rows(fm.cmb_ikt_pdm_usr_Sfera.SelectedIndex).Item("Nazwa").ToString.Trim
                oGT.OperatorHaslo = DTUsr.Rows(fm.cmb_ikt_pdm_usr_Sfera.SelectedIndex).Item("uz_Haslo").ToString.Trim
            End Using
        Else
            Dim tab_Uzytkownik As New DataTable
            If Not sql_Select(conn, True, tab_Uzytkownik, "SELECT TOP 1 uz_Id, LTRIM (RTRIM (LTRIM(RTRIM (uz_Nazwisko))+' '+LTRIM (RTRIM (uz_Imie)))) as uz_Login, uz_Haslo FROM dbo.pd_Uzytkownik WHERE uz_Status=1 ORDER BY uz_Id", Tytul & "Błąd sprawdzania użytkownika do logowania w Sferze", Nothing, 1500, Nothing) Then Return Nothing
            If tab_Uzytkownik.Rows.Count = 0 Then
                blad(Tytul & "Brak aktywnego użytkownika do logowania w Sferze", Nothing, Nothing, Nothing)
                Return Nothing
            End If
            oGT.Operator = tab_Uzytkownik.Rows(0).Item("uz_Login").ToString.Trim
            oGT.OperatorHaslo = tab_Uzytkownik.Rows(0).Item("uz_Haslo").ToString.Trim
        End If
        Try
            StartSferaGT = oGT.Uruchom(0, 18)
            If StartSferaGT Is Nothing Then blad(Tytul & "Nie wybrano podmiotu mającego uruchomioną Sferę GT", Nothing, Nothing, Nothing)
        Catch ex As Exception
            blad(Tytul & "Błąd uruchomienia Insert GT", ex, Nothing, Nothing)
        End Try
    End Function

    Private Sub ZamknijSferaSubGTNav(ByVal oNav As InsERT.Navireo, ByVal oSGT As InsERT.Subiekt, ByVal CzyNavireo As Boolean)
        Dim prog As Object = If(CzyNavireo, oNav, CObj(oSGT))
        If prog IsNot Nothing Then prog.Zakoncz()
    End Sub

    Private Sub ZamknijSferaRewGTNav(ByVal oNav As InsERT.Navireo, ByVal oRew As InsERT.Rewizor, ByVal CzyNavireo As Boolean)
        Dim prog As Object = If(CzyNavireo, oNav, CObj(oRew))
        If prog IsNot Nothing Then prog.Zakoncz()
    End Sub

    ''' <summary>
    ''' The managers below come from Navireo when CzyNavireo, otherwise from oProg (Subiekt or Rewizor).
    ''' </summary>
    Private Function SferaKhManager(ByVal oNav As InsERT.Navireo, ByVal oProg As Object, ByVal CzyNavireo As Boolean) As Object
        Return If(CzyNavireo, oNav, oProg).KontrahenciManager
    End Function

    Private Function SferaTwManager(ByVal oNav As InsERT.Navireo, ByVal oProg As Object, ByVal CzyNavireo As Boolean) As Object
        Return If(CzyNavireo, oNav, oProg).TowaryManager
    End Function

    Private Function SferaPKManager(ByVal oNav As InsERT.Navireo, ByVal oProg As Object, ByVal CzyNavireo As Boolean) As Object
        Return If(CzyNavireo, oNav, oProg).PlanKontManager
    End Function

    Private Function SferaFinManager(ByVal oNav As InsERT.Navireo, ByVal oProg As Object, ByVal CzyNavireo As Boolean) As Object
        Return If(CzyNavireo, oNav, oProg).FinManager
    End Function

    Private Function SferaDkrManager(ByVal oNav As InsERT.Navireo, ByVal oProg As Object, ByVal CzyNavireo As Boolean) As Object
        Return If(CzyNavireo, oNav, oProg).DekretyManager
    End Function

    Private Function SferaDokManager(ByVal oNav As InsERT.Navireo, ByVal oProg As Object, ByVal CzyNavireo As Boolean) As Object
        Return If(CzyNavireo, oNav, oProg).SuDokumentyManager
    End Function

    Private Function SferaBilansOtwarcia(ByVal oNav As InsERT.Navireo, ByVal oProg As Object, ByVal CzyNavireo As Boolean) As Object
        Return If(CzyNavireo, oNav, oProg).BilansOtwarcia
    End Function

End Class
