' Fetches a currency's average rate from the basic bank's rate tables for a date, returning the
' rate, unit count, rate date and a success flag.
Imports System.Data.SqlClient

Partial Public Class Form1
    Inherits Form


    Private Function PodajKursWalutyNBPsredni(MyConn As SqlConnection, Waluta As String, DataWaluty As Date, OstatniJesliNieMa As Boolean) As StrKursWaluty
        Dim WynikOk As Boolean = True
        Dim DataPorownanie As String
        Dim SqlCommand As String = "SELECT TOP 1 wk_Data, wk_Zakup, wk_Sprzedaz, wk_Sredni, wl_LiczbaJednostek " & _
                                   "FROM sl_WalutaKurs " & _
                                   "INNER JOIN sl_WalutaTabelaKursow ON wtk_ID=wk_IdTabeli " & _
                                   "INNER JOIN dbo.sl_WalutaBank ON wbn_Id=wtk_IdBanku " & _
                                   "INNER JOIN sl_Waluta ON wl_Symbol=wk_Symbol " & _
                                   "WHERE wbn_Podstawowy=1 AND wk_Symbol='" & Replace(Waluta, "'", "''") & "' AND wk_Data "

        Dim MyTable As New DataTable
        Dim WynikFunkcji As New StrKursWaluty


        With WynikFunkcji
            ' These defaults of 1 remain when no row matches, so a missing rate reads as 1 per
            ' unit while WynikOperacji stays True.
            .Kurs = 1
            .LiczbaJednostek = 1
            .WynikOperacji = True

            If OstatniJesliNieMa = True Then
                ' With "<=", the descending date order makes TOP 1 return the newest rate on or
                ' before the date.
                DataPorownanie = "<="
            Else
                DataPorownanie = "="
            End If

            DataPorownanie = DataPorownanie & dt2str(DataWaluty, Daty2StrEnum.Dt2StrPolska)
            SqlCommand = SqlCommand & DataPorownanie
            SqlCommand = SqlCommand & " ORDER BY wk_Data DESC"

            If sql_Select(MyConn, True, MyTable, SqlCommand, "Błąd odczytu kursów walut", Nothing, 1500, Nothing) = True Then
                If MyTable.Rows.Count > 0 Then
                    .Kurs = CDec(MyTable.Rows(0)("wk_Sredni"))
                    .LiczbaJednostek = CDec(MyTable.Rows(0)("wl_LiczbaJednostek"))
                    ' DataKursu is set only here and may be earlier than DataWaluty under the "<="
                    ' fallback.
                    .DataKursu = CDate(MyTable.Rows(0)("wk_Data"))
                End If
            Else
                ' Only a failed query clears the flag; an empty result does not.
                WynikOk = False
            End If

            .WynikOperacji = WynikOk

        End With
        Return WynikFunkcji
    End Function


End Class
