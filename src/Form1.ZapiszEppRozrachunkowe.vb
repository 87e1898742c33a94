' Writes the rows of tbl to a text file in code page 1250. The file starts with a header block
' from Zapisz_Naglowek_Epp, followed by a [NAGLOWEK]/[ZAWARTOSC] section with one comma-separated
' line per row. Zapisz_kontrahenci_epp then writes the contractor section into the same open
' writer. The row loop moves the progress bar from 5 to 65, and the contractor writer is handed 65
' as its starting point. GTWersjaPP decides whether the VAT amounts and the split-payment flag are
' read from the row or written as zeros.
Option Explicit On
Option Strict Off
Imports System.Data.SqlClient
Imports System.IO
Imports System.IO.Ports
Imports System.Text
Imports System.Drawing.Printing
Imports GeneratorTablic
Imports COMMON
Imports Ionic.Zlib

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns False if the header cannot be written, if anything in the loop or the contractor
    ''' step throws, or if closing throws; otherwise it returns what Zapisz_kontrahenci_epp
    ''' returned. tbl must provide every column read below, because a missing column throws and is
    ''' reported through blad. pgProgressBar may be Nothing.
    ''' </summary>
    Private Function ZapiszEPPRozrachunkowe(ByVal FileNameEPP As String, ByVal tbl As DataTable, ByVal tblKh As DataTable, ByVal GTWersjaPP As Integer, ByVal rwPodmiot As DataRow, ByVal rwMagazyn As DataRow, ByVal myConn As SqlConnection, ByRef pgProgressBar As ToolStripProgressBar) As Boolean
        Dim FileEPP As StreamWriter = Nothing
        Dim tmp_LiczbaRozrachunkow As Integer
        Dim tmp_CurrentRozrachunek As Integer
        Dim rowRozrachunek As Object
        Dim tmp_KwotaISplacona As Decimal
        Dim tmp_Splacona As Integer
        Dim tmp_TypSplaty As Integer
        Dim tmp_Korekta As Integer
        Dim tmp_DataKursu As String
        Dim tmp_TypKursu As Integer
        Dim tmp_Kurs As Decimal
        Dim tmp_Kontrahent As String
        Dim tmp_Nazwa As String
        Dim tmp_WartBruttoWaluta As Decimal
        Dim tmp_SplataBrutto As Decimal
        Dim tmp_LiczbaJednostek As Decimal
        Dim tmp_Kh_flagi_Text As String
        Dim tmp_Kh_flagi_Data As String
        Dim tmp_Kh_flagi_Numer As String
        Dim tmp_Kh_flagi_Numer1 As String
        Dim tmp_Kh_flagi_Uwagi As String
        Dim FileCreated As Boolean
        Dim tmp_Kh_Jednor As Integer
        Dim tmp_VATPozostalo As Decimal
        Dim tmp_RezultatKh As Boolean
        Try
            ' Passing False as the second argument overwrites an existing file instead of
            ' appending to it.
            FileEPP = New StreamWriter(FileNameEPP, False, System.Text.Encoding.GetEncoding(1250))
            FileCreated = Zapisz_Naglowek_Epp(FileEPP, rwPodmiot, rwMagazyn, Now, Now, Reg_Proj & " 4.01 " & "15.02.2026 Lic: " & LicencjaOpcje.ToString, "1.05.2", "1250", 3)
            ' This early return closes the writer itself, because the Return skips the closing
            ' block at the end of the function.
            If (FileCreated = False) Then
                FileEPP.Close()
                Return False
            End If

            ' Section order matters: the record lines must follow [ZAWARTOSC], and the contractor
            ' section is appended after a blank line once the loop ends.
            FileEPP.WriteLine("[NAGLOWEK]")
            FileEPP.WriteLine(Ch34("ROZRACHUNKI"))
            FileEPP.WriteLine("")
            FileEPP.WriteLine("[ZAWARTOSC]")
            tmp_CurrentRozrachunek = 0
            tmp_LiczbaRozrachunkow = tbl.Rows.Count

            For Each rowRozrachunek In tbl.Rows
                Dim tmp_Dokument As Integer
                Dim tmp_Platnik As String
                Dim tmp_DataKsiegowania As Date
                Dim tmp_TerminPlatnosci As Date
                Dim tmp_NumerPelny As String
                Dim tmp_SymbolWaluty As String
                Dim tmp_VatAmount As Decimal

                tmp_CurrentRozrachunek = tmp_CurrentRozrachunek + 1
                tmp_VatAmount = 0
                tmp_VATPozostalo = 0
                If (pgProgressBar IsNot Nothing) Then
                    ' Inside the loop the row count is at least 1, so the division is defined.
                    ' With 10 rows the bar reads 5 + Int(3/10*60) = 23 after the third row and 65
                    ' after the last, which is where the contractor step continues.
                    pgProgressBar.Value = 5 + Int(tmp_CurrentRozrachunek / tmp_LiczbaRozrachunkow * 60)
                End If

                ' A null document type is written as -1 instead of failing the Integer assignment.
                If (IsDBNull(rowRozrachunek("nzf_Typ"))) Then
                    tmp_Dokument = -1
                Else
                    tmp_Dokument = rowRozrachunek("nzf_Typ")
                End If

                tmp_Platnik = Lewo(rowRozrachunek("kh_symbol"), 20)
                tmp_DataKsiegowania = rowRozrachunek("nzf_Data")

                ' The due date is kept only if it is present, later than 1 January 1950 and not
                ' earlier than the booking date. For example, a due date two days before the
                ' booking date is replaced by the booking date.
                If (Not IsDBNull(rowRozrachunek("nzf_TerminPlatnosci")) AndAlso rowRozrachunek("nzf_TerminPlatnosci") > New Date(1950, 1, 1) AndAlso rowRozrachunek("nzf_TerminPlatnosci") >= tmp_DataKsiegowania) Then
                    tmp_TerminPlatnosci = rowRozrachunek("nzf_TerminPlatnosci")
                Else
                    tmp_TerminPlatnosci = tmp_DataKsiegowania
                End If

                tmp_NumerPelny = Lewo(rowRozrachunek("nzf_NumerPelny"), 30)
                tmp_SymbolWaluty = Lewo(rowRozrachunek("nzf_IdWaluty"), 3)

                ' For types 39 and 40, the first amount is the original value, the second is
                ' nzf_WartoscWaluta, and the flag is 1 only when nzf_Status is 1.
                If (tmp_Dokument = 39) Or (tmp_Dokument = 40) Then
                    tmp_WartBruttoWaluta = Wart(rowRozrachunek("nzf_WartoscPierwotnaWaluta"))
                    tmp_SplataBrutto = Wart(rowRozrachunek("nzf_WartoscWaluta"))
                    tmp_Splacona = IIf(rowRozrachunek("nzf_Status") = 1, 1, 0)
                Else
                    ' For all other types, the second amount is nzf_WartoscWaluta minus
                    ' nzf_SplataWaluta (for example 100 and 30 give 70), and the flag is always 1.
                    tmp_WartBruttoWaluta = Wart(rowRozrachunek("nzf_WartoscWaluta"))
                    tmp_SplataBrutto = Wart(rowRozrachunek("nzf_WartoscWaluta")) - Wart(rowRozrachunek("nzf_SplataWaluta"))
                    tmp_Splacona = 1
                End If

                tmp_TypSplaty = Wart0(rowRozrachunek("nzf_TypOdsetek"))
                tmp_KwotaISplacona = Wart(rowRozrachunek("nzf_StopaOdsetek"))

                ' A null correction flag counts as 0.
                If Not IsDBNull(rowRozrachunek("nzf_Korekta")) Then
                    tmp_Korekta = IIf(rowRozrachunek("nzf_Korekta"), 1, 0)
                Else
                    tmp_Korekta = 0
                End If

                If Not IsDBNull(rowRozrachunek("nzf_DataKursu")) Then
                    tmp_DataKursu = DateConv(rowRozrachunek("nzf_DataKursu"))
                Else
                    tmp_DataKursu = ""
                End If

                tmp_TypKursu = Wart0(rowRozrachunek("nzf_RodzajKursu"))
                tmp_Kurs = Wart(rowRozrachunek("nzf_Kurs"))
                tmp_Kontrahent = Lewo(rowRozrachunek("adr_NIP"), 20)
                tmp_Nazwa = Lewo(rowRozrachunek("adr_Nazwa"), 50)

                If (IsDBNull(rowRozrachunek("kh_Jednorazowy"))) Then
                    tmp_Kh_Jednor = 0
                Else
                    ' The "1" or "0" string is converted into the Integer variable because Option
                    ' Strict is Off; a null column gives 0.
                    tmp_Kh_Jednor = IIf(rowRozrachunek("kh_Jednorazowy"), "1", "0")
                End If

                ' These fields are reset on every row, so a row whose kh_Jednorazowy is false
                ' writes empty strings instead of the previous row's address.
                tmp_Kh_flagi_Text = ""
                tmp_Kh_flagi_Data = ""
                tmp_Kh_flagi_Numer = ""
                tmp_Kh_flagi_Numer1 = ""
                tmp_Kh_flagi_Uwagi = ""
                tmp_LiczbaJednostek = Wart(rowRozrachunek("nzf_LiczbaJednostek"))

                If tmp_Kh_Jednor = 1 Then
                    ' Carriage returns and line feeds in the full name become the text \#13 and
                    ' \#10, so the record stays on one line of the file.
                    tmp_Kh_flagi_Text = Lewo(rowRozrachunek("adr_NazwaPelna").ToString().Replace(vbCr, "\#13").Replace(vbLf, "\#10"), 80)
                    tmp_Kh_flagi_Data = Lewo(rowRozrachunek("adr_Miejscowosc"), 30)
                    tmp_Kh_flagi_Numer = Lewo(rowRozrachunek("adr_Kod"), 6)
                    tmp_Kh_flagi_Numer1 = Lewo(rowRozrachunek("adr_Adres"), 50)
                    tmp_Kh_flagi_Uwagi = Lewo(rowRozrachunek("adr_Telefon"), 50)
                End If

                ' These four writes emit the fixed leading columns of a record. Every branch below
                ' writes its own leading comma, so each line has the same column count whether or
                ' not a value is present.
                FileEPP.Write(tmp_Dokument.ToString & "," & Ch34(tmp_Platnik) & "," & DateConv(tmp_DataKsiegowania) & "," & DateConv(tmp_TerminPlatnosci) & "," & Ch34(tmp_NumerPelny) & "," & Ch34(tmp_SymbolWaluty) & "," & NFormat(tmp_WartBruttoWaluta) & ",")
                FileEPP.Write(NFormat(tmp_SplataBrutto) & "," & tmp_TypSplaty.ToString & "," & NFormat(tmp_KwotaISplacona) & "," & tmp_Splacona.ToString & "," & tmp_Korekta.ToString & "," & tmp_DataKursu & ",")
                FileEPP.Write(tmp_TypKursu.ToString & "," & NFormat(tmp_Kurs) & "," & Ch34(tmp_Kontrahent) & "," & Ch34(tmp_Nazwa) & "," & tmp_Kh_Jednor.ToString & "," & Ch34(tmp_Kh_flagi_Text) & "," & Ch34(tmp_Kh_flagi_Data) & ",")
                FileEPP.Write(Ch34(tmp_Kh_flagi_Numer) & "," & Ch34(tmp_Kh_flagi_Numer1) & "," & Ch34(tmp_Kh_flagi_Uwagi) & "," & NFormat(tmp_LiczbaJednostek))

                ' When GTWersjaPP is 0 or less, the two VAT columns are written as zeros instead
                ' of being read from the row.
                If (GTWersjaPP > 0) Then
                    tmp_VatAmount = Wart(rowRozrachunek("nzf_VATPierwotnyWaluta"))
                    tmp_VATPozostalo = Wart(rowRozrachunek("nzf_VATPozostaloWaluta"))
                    FileEPP.Write("," & NFormat(tmp_VatAmount) & "," & NFormat(tmp_VATPozostalo))
                Else
                    FileEPP.Write(",0,0")
                End If

                'bit split payment
                If (GTWersjaPP = 2) AndAlso Not IsDBNull(rowRozrachunek("nzf_MechanizmPodzielonejPlatnosci")) AndAlso CBool(rowRozrachunek("nzf_MechanizmPodzielonejPlatnosci")) Then
                    ' The split-payment column is read only when GTWersjaPP is 2; any other value
                    ' writes 0 without touching that column.
                    FileEPP.Write(",1")
                Else
                    FileEPP.Write(",0")
                End If
                'kategoria
                If Not IsDBNull(rowRozrachunek("nzf_IdKategorii")) AndAlso Not IsDBNull(rowRozrachunek("kat_nazwa")) AndAlso Not String.IsNullOrEmpty(rowRozrachunek("kat_nazwa").ToString()) Then
                    ' The category name is written only when the row has both a category id and a
                    ' non-empty name; otherwise the field is left empty.
                    FileEPP.Write("," & Ch34(Lewo(rowRozrachunek("kat_nazwa").ToString(), 50)))
                Else
                    FileEPP.Write(",")
                End If
                'tekst dokument
                If Not IsDBNull(rowRozrachunek("flg_Text")) AndAlso Not String.IsNullOrEmpty(rowRozrachunek("flg_Text").ToString()) Then
                    FileEPP.Write("," & Ch34(Lewo(rowRozrachunek("flg_Text").ToString(), 50)))
                Else
                    FileEPP.Write(",")
                End If
                ' The line break comes only after all columns, so each record is exactly one
                ' physical line.
                FileEPP.WriteLine()
            Next rowRozrachunek
            FileEPP.WriteLine("")

            ' The contractor section goes into the same writer, and its result becomes the
            ' function's result; 65 is where the progress bar stands after the loop.
            tmp_RezultatKh = Zapisz_kontrahenci_epp(FileEPP, tblKh, myConn, 65, pgProgressBar)
        Catch ex As Exception
            ' Any exception here, including one from the contractor step, is reported and sets the
            ' result to False, but the writer is still closed below.
            blad("Wystąpił błąd przy zapisie", ex, Nothing, Nothing)
            tmp_RezultatKh = False
        End Try

        ' Closing sits in its own Try so that a close failure is reported and makes the result False.
        ' FileEPP is Nothing if the constructor threw.
        Try
            If Not FileEPP Is Nothing Then
                FileEPP.Close()
            End If


        Catch ex As Exception
            blad("Wystąpił błąd przy zapisie", ex, Nothing, Nothing)
            tmp_RezultatKh = False
        End Try

        ' A True result therefore needs the contractor step to succeed and the file to close
        ' without error.
        Return tmp_RezultatKh
    End Function

End Class
