' Rewrites a Crystal Reports template (.rpt) that is stored zlib-compressed in the SQL table
' dbo.wy_Plik. crx_PrzerobWzorce loads and decompresses the stored bytes, writes them to a
' temporary file and opens it with the Crystal Reports RDC (CRAXDRT). It then applies one of nine
' layout or data changes chosen by a numeric code, saves the report, compresses it and writes it
' back with an MD5 hash inside a transaction. The Crx* helpers each edit the open report and
' return an empty string on success or a markup message, and any non-empty message stops the save.
' The SQL server, login, password, database and Windows-auth flag are stored in instance fields by
' crx_PrzerobWzorce, and the helpers that log the report on to the database read them, so that
' call must come first.
Imports CRAXDRT
Imports System.Runtime.InteropServices
Imports Ionic.Zlib
Imports System.IO
Imports System.Data.SqlClient
Imports System.Security.Cryptography

''' <summary>
''' Inherits MarshalByRefObject, so a caller in another application domain works with an instance
''' through a proxy rather than a copy, and the Crystal COM objects are created in the worker's own
''' domain.
''' </summary>
Public Class CrystalReportSandWorker
    Inherits MarshalByRefObject
    ''' <summary>
    ''' Connection settings shared by the instance methods. crx_PrzerobWzorce overwrites all five on
    ''' every call before anything reads them, and lNewSqlConn, CrxDorobOdbiorceWarunek,
    ''' CrxDorobJPK_VAT and CrxDorobKSeF build their logons from them. Because this is instance
    ''' state, two overlapping calls on one instance would share and overwrite these values.
    ''' </summary>
    Dim lsSqlSrv As String
    Dim lsSqlLoign As String
    Dim lsSqlPassWd As String
    ''' <summary>
    ''' Database name used for ChangeDatabase and as the Initial Catalog of the OLE DB strings
    ''' handed to Crystal.
    ''' </summary>
    Dim lsSqlDB As String
    ''' <summary>
    ''' True switches every connection string built here to integrated Windows security, and the
    ''' login and password are then left out of the SqlClient string.
    ''' </summary>
    Dim lbWinAuth As Boolean = False


    ''' <summary>
    ''' Loads template wzId, applies change RodzajPrzerobki and stores the result back, returning a
    ''' markup string: "&lt;b&gt;&lt;g&gt;OK&lt;/g&gt;&lt;/b&gt;" when the save to the database
    ''' succeeded, otherwise the first error or info text produced. The meaning of bPar1..bPar5 and
    ''' iPar1..iPar2 depends on RodzajPrzerobki (see the Select Case). KatalogKopia, when non-empty,
    ''' receives an uncompressed copy of the template as it was before the change. OznaczZewn makes
    ''' CrxUpdateWzorzecDB also mark the wy_Wzorzec row.
    ''' </summary>
    Public Function crx_PrzerobWzorce(wzId As Integer, NazwaWzorca As String, RodzajPrzerobki As Integer, KatalogKopia As String, OznaczZewn As Boolean, iTypPliku As Integer, DozwoloneTypyPlikow As Integer(),
                                      pdmWersjaGT As Integer, adrNIP As String,
                                      sSqlSrv As String, sSqlLoign As String, sSqlPassWd As String, sSqlDB As String, bWinAuth As Boolean, sPathDir As String,
                                      bPar1 As Boolean, bPar2 As Boolean, bPar3 As Boolean, bPar4 As Boolean, bPar5 As Boolean, iPar1 As Integer, iPar2 As Integer) As String
        ' Collects the outcome. An empty value means no step has failed so far, and it becomes
        ' "OK" only at the end of a successful run.
        Dim sPowod As String = ""
        Dim dtFile_wy_Plik As New DataTable
        Dim flNazwaPliku As String
        Dim flZawartoscTMPFile As String
        Dim flZawartoscBackupFile As String
        Dim flZawartoscZwolnijPamiec As String
        Dim flIdPliku As Integer
        Dim flIdJezykaWzorca As Integer
        Dim arBufferPlik() As Byte
        Dim arBufferPlikZFilesystem() As Byte
        Dim bByloDCompress As Boolean

        Dim pMainRaport As CRAXDRT.Application = Nothing
        Dim ReportObject As CRAXDRT.Report = Nothing
        Dim bcz_OtwarcieRaportuError As Boolean
        Dim bcz_Wynik As Boolean

        Dim SqlConn As SqlConnection

        ' The whitelist applies only when a non-empty array is given. A Nothing or empty array
        ' accepts every iTypPliku. For example, allowed {1, 2} with iTypPliku 3 is rejected before
        ' any database work.
        If DozwoloneTypyPlikow IsNot Nothing AndAlso DozwoloneTypyPlikow.Length > 0 Then
            Dim bcTyp As Boolean = False
            For Each RozwPlik As Integer In DozwoloneTypyPlikow
                If RozwPlik = iTypPliku Then bcTyp = True
            Next
            If Not bcTyp Then
                Return "<b><r>BŁĄD</r></b> Typ wzorca nie jest obsługiwany"
            End If
        End If

        ' The fields must be set before lNewSqlConn, which reads them. Server, login and database
        ' are trimmed, and the password is kept exactly as given.
        lbWinAuth = bWinAuth
        lsSqlSrv = sSqlSrv.Trim
        lsSqlLoign = sSqlLoign.Trim
        lsSqlPassWd = sSqlPassWd
        lsSqlDB = sSqlDB.Trim

        ' Passing 0 appends "Connection Timeout=0" (only -1 omits it), which in SqlClient means
        ' waiting without a limit for the connection.
        SqlConn = lNewSqlConn(sSqlDB, 0)

        ' lNewSqlConn returns Nothing when opening the connection or switching to the database
        ' threw.
        If SqlConn Is Nothing Then
            Return "<b><r>BŁĄD:</r></b> Nie można nawiązać połączenia z bazą danych. Sprawdź dane połączenia i spróbuj ponownie."
        End If
        ' lNewSqlConn already opens the connection, so this only matters if it came back in
        ' another state.
        If SqlConn.State <> ConnectionState.Open Then SqlConn.Open()
        bByloDCompress = False
        ' Reads page 0 of the template's files together with the template's language id from the
        ' joined wy_wzorzec row. wzId is an Integer, so the concatenated text can only be digits
        ' and a sign. Only a True result from sql_Select continues; otherwise the read-error
        ' message is returned.
        If sql_Select(SqlConn, True, dtFile_wy_Plik, "Select wpl_Id,wpl_NazwaPliku,wpl_SkrotMD5,wzw_Jezyk FROM dbo.wy_Plik INNER JOIN dbo.wy_wzorzec On wzw_Id=wpl_WzorzecId WHERE wpl_NrStrony=0 And wpl_WzorzecId=" & wzId.ToString, Nothing, Nothing, 1500, Nothing) Then
            ' Exactly one row is required. Zero rows, or several page-0 files for one template,
            ' both end in the "not found" message further down.
            If dtFile_wy_Plik.Rows.Count = 1 Then
                With dtFile_wy_Plik.Rows(0)
                    flNazwaPliku = .Item("wpl_NazwaPliku").ToString
                    flIdPliku = CInt(.Item("wpl_id"))
                    ' The language id is passed to the MPP and KSeF helpers, which pick German or
                    ' English texts for ids 7 and 9.
                    flIdJezykaWzorca = CInt(.Item("wzw_Jezyk"))

                    ' Reads the raw, still compressed blob by file id. A missing row, a read error
                    ' or a zero-length blob all lead to the "empty file" return below.
                    arBufferPlikZFilesystem = WczytajCrxRaport(SqlConn, flIdPliku)

                    If arBufferPlikZFilesystem Is Nothing OrElse arBufferPlikZFilesystem.Length = 0 Then
                        Return "BŁĄD: Pusty plik/brak pliku wzorca."
                    End If

                    ' The stored blob is zlib data. Decompressing it yields the .rpt bytes Crystal
                    ' can open, and Nothing here means the data could not be inflated.
                    arBufferPlik = DecodeEncodeZLIB(arBufferPlikZFilesystem, CompressionMode.Decompress)

                    If arBufferPlik Is Nothing OrElse arBufferPlik.Length = 0 Then
                        Return "BŁĄD: Nie udało się zdekompresować pliku RPT."
                    End If
                    flZawartoscBackupFile = ""
                    ' GetTempFileName creates an empty file with a unique name. That file is
                    ' deleted and ".rpt" is appended, so Crystal gets a path with the report
                    ' extension and the placeholder file does not linger.
                    flZawartoscTMPFile = IO.Path.GetTempFileName
                    DelFile(flZawartoscTMPFile)
                    flZawartoscTMPFile = flZawartoscTMPFile & ".rpt"

                    ' A second unique .rpt path receives the modified report from SaveAs. Keeping
                    ' it separate from the opened file means the input file is never overwritten
                    ' while Crystal holds it.
                    flZawartoscZwolnijPamiec = IO.Path.GetTempFileName
                    DelFile(flZawartoscZwolnijPamiec)
                    flZawartoscZwolnijPamiec = flZawartoscZwolnijPamiec & ".rpt"

                    ' With a backup folder given, the copy is named template name + "_" + file
                    ' name, with characters invalid in file names replaced by "_". Despite its
                    ' name, bByloDCompress only records that a backup is wanted. An older backup
                    ' with the same name is deleted first.
                    If Not String.IsNullOrEmpty(KatalogKopia) Then
                        flZawartoscBackupFile = IO.Path.Combine(KatalogKopia, ReplaceCharFileName(NazwaWzorca & "_" & flNazwaPliku))

                        bByloDCompress = True
                        DelFile(flZawartoscBackupFile)
                    End If

                    '*************Właściwa część przeróbki**************************
                    DelFile(flZawartoscTMPFile)
                    DelFile(flZawartoscZwolnijPamiec)

                    Try
                        ' A write failure returns at once. At this point no COM object exists yet
                        ' and the connection is left as it is.
                        IO.File.WriteAllBytes(flZawartoscTMPFile, arBufferPlik)
                    Catch ex As Exception
                        DelFile(flZawartoscTMPFile)
                        Return "<b><r>BŁĄD</r></b> zapisu pliku tymczasowego: " & flZawartoscTMPFile & " Opis błedu: " & ex.Message
                    End Try

                    Try
                        ' The backup holds the decompressed original bytes, written before any
                        ' change, so it can be opened directly in Crystal.
                        If bByloDCompress Then IO.File.WriteAllBytes(flZawartoscBackupFile, arBufferPlik)
                    Catch ex As Exception
                        DelFile(flZawartoscTMPFile)
                        DelFile(flZawartoscBackupFile)
                        Return "<b><r>BŁĄD</r></b> zapisu pliku backupu: " & flZawartoscBackupFile & " Opis błedu: " & ex.Message
                    End Try

                    Try
                        bcz_OtwarcieRaportuError = False
                        ' A failure to create the engine or to open the file is not returned at
                        ' once. The flag skips the change and the save, while cleanup and the
                        ' connection close still run.
                        pMainRaport = New CRAXDRT.Application()
                        ReportObject = pMainRaport.OpenReport(flZawartoscTMPFile, CRAXDRT.CROpenReportMethod.crOpenReportByTempCopy)
                    Catch e As Exception 'Jeżeli zwrócił kod błędu
                        sPowod = "<b><r>BŁĄD</r></b> Otwarcia pliku obiektu Crystal Reports. Opis błedu: " + e.Message
                        bcz_OtwarcieRaportuError = True
                    End Try

                    If (Not bcz_OtwarcieRaportuError) Then

                        Try
                            ' The codes that have a Case are 1 to 9. Any other value changes
                            ' nothing, leaves sPowod empty, and the unchanged report is still
                            ' saved and written back.
                            Select Case RodzajPrzerobki
                                Case 1 'Dorabianie sekcji MPP
                                    ' iPar1 selects the MPP mode handled in CrxDorobMPP, and the
                                    ' template language chooses the caption text.
                                    sPowod = CrxDorobMPP(ReportObject, flIdJezykaWzorca, iPar1)

                                Case 2 'Zmiana wysokości naglowka i/lub stoki
                                    ' bPar1 and bPar2 switch the header and the footer change on,
                                    ' and iPar1 and iPar2 are the new heights in hundredths of a
                                    ' centimetre.
                                    sPowod = CrxZmienNaglowekStopka(ReportObject, bPar1, bPar2, iPar1, iPar2)

                                Case 3 'Dorabianie warunku odbiorcy
                                    ' bPar2 additionally adds the recipient NIP section. iTypPliku
                                    ' may be forced to 107 inside the helper when the report lacks
                                    ' adr__EwidOdb.
                                    sPowod = CrxDorobOdbiorceWarunek(ReportObject, bPar2, iTypPliku, sSqlDB)

                                Case 4 'Usunięcie warunku odbiorcy
                                    sPowod = CrxDorobOdbiorceWarunekUsun(ReportObject)

                                Case 5 'Usunięcie kwadratów z podpisami
                                    ' Modes 5 and 6 share CrxUsunKwadratyPodpisy: argument 1 hides
                                    ' the signature boxes and 2 restores them.
                                    sPowod = CrxUsunKwadratyPodpisy(ReportObject, 1)

                                Case 6 'Przywrócenie kwadratów z podpisami
                                    sPowod = CrxUsunKwadratyPodpisy(ReportObject, 2)

                                Case 7 'Dorabianie JPK_VAT
                                    ' bPar1 adds the document-level JPK_VAT section, bPar2 adds
                                    ' the per-item GTU code, and iPar1 picks the item column (1, 2
                                    ' or 3) the GTU code is placed over.
                                    sPowod = CrxDorobJPK_VAT(ReportObject, SqlConn.ConnectionString, sSqlDB, pdmWersjaGT, adrNIP, bPar1, bPar2, iPar1)

                                Case 8 'Usunięcie JPK_VAT
                                    ' pdmWersjaGT is only used as a minimum-version gate inside
                                    ' the helper.
                                    sPowod = CrxUsunJPK_VAT(ReportObject, pdmWersjaGT)

                                Case 9 'Dorabianie KSEF
                                    ' KSeF support needs pdmWersjaGT of at least 8700, and below
                                    ' that the report is left untouched and the error is returned.
                                    If pdmWersjaGT < 8700 Then
                                        sPowod = "<b><r>BŁĄD:</r></b> Przeróbki pliku Crystal Reports. Opis błedu: Wersja GT nie obsługuje KSeF."
                                    Else
                                        ' bPar4 draws the QR subreports without borders, and bPar5
                                        ' replaces subreports that are already present instead of
                                        ' keeping them.
                                        sPowod = CrxDorobKSeF(ReportObject, sSqlDB, sPathDir, iTypPliku, flIdJezykaWzorca, bPar4, bPar5)

                                        If String.IsNullOrEmpty(sPowod) Then
                                            ' The optional follow-up steps run only when the KSeF
                                            ' part succeeded and stop at the first failure. A
                                            ' failure message gets a hint that the QR codes alone
                                            ' can be added with this option turned off.
                                            If bPar1 Then
                                                sPowod = CrxDorobOdbiorceWarunek(ReportObject, bPar2, iTypPliku, sSqlDB)
                                                If Not String.IsNullOrEmpty(sPowod) Then
                                                    sPowod &= NewLine(1) & " <r><b>Uwaga:</b> Po wyłączeniu opcji dorabiania odbiorcy/NIPu <b>będzie możliwe</b> dorbienie samych kodów QR</r>"
                                                End If
                                            End If
                                        End If

                                        If String.IsNullOrEmpty(sPowod) Then
                                            If bPar3 Then
                                                sPowod = CrxUsunKwadratyPodpisy(ReportObject, 1)
                                                If Not String.IsNullOrEmpty(sPowod) Then
                                                    sPowod &= NewLine(1) & " <r><b>Uwaga:</b> Po wyłączeniu usuwania kwadratów <b>będzie możliwe</b> dorbienie samych kodów QR</r>"
                                                End If
                                            End If
                                        End If
                                    End If

                                Case Else

                            End Select
                        Catch e As Exception
                            sPowod = "<b><r>BŁĄD:</r></b> Przeróbki pliku Crystal Reports. Opis błedu: " + e.Message
                        End Try
                    End If

                    ' Any non-empty text counts as failure, including informational replies such
                    ' as "already has MPP support". In that case nothing is saved or written back,
                    ' and the text is returned unchanged.
                    If Not String.IsNullOrEmpty(sPowod) Then bcz_OtwarcieRaportuError = True

                    Try
                        If Not bcz_OtwarcieRaportuError AndAlso String.IsNullOrEmpty(sPowod) Then
                            ' The report is written in the cr80FileFormat file format to the
                            ' second temp path, and that file is what CrxUpdateWzorzecDB reads
                            ' back.
                            ReportObject.SaveAs(flZawartoscZwolnijPamiec, CRAXDRT.CRReportFileFormat.cr80FileFormat)
                        End If
                        ' DiscardSavedData runs whether or not a save happened. A failure in
                        ' SaveAs or here is turned into an error and blocks the database update.
                        If ReportObject IsNot Nothing Then ReportObject.DiscardSavedData()
                    Catch e As Exception 'Jeżeli zwrócił kod błędu
                        sPowod = "<b><r>BŁĄD</r></b> Zapisu pliku tymczasowego Crystal Reports. Opis błedu: " + e.Message
                        bcz_OtwarcieRaportuError = True
                    End Try

                    If Not bcz_OtwarcieRaportuError Then
                        ' bcz_Wynik stays False when this call is skipped, but it is then never
                        ' read, because the final message is only set when no error occurred.
                        bcz_Wynik = CrxUpdateWzorzecDB(flIdPliku, wzId, flZawartoscZwolnijPamiec, SqlConn, OznaczZewn)
                    End If

                Try
                    ' ReportObject is replaced by a fresh empty report from NewReport. The release
                    ' below therefore acts on that new object, while the opened template's wrapper
                    ' is only released by the garbage-collection passes further down.
                    If pMainRaport IsNot Nothing Then ReportObject = pMainRaport.NewReport()
                Catch exRel As Exception
                End Try
                Try
                    If ReportObject IsNot Nothing Then
                        ' Every release step swallows its own exceptions, so a failure in one does
                        ' not stop the later cleanup or the file deletion.
                        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(ReportObject)
                        ReportObject = Nothing
                    End If
                Catch exRel As Exception
                End Try
                Try
                    If pMainRaport IsNot Nothing Then
                        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(pMainRaport)
                        pMainRaport = Nothing
                    End If
                Catch exRel As Exception
                End Try
                ' Two rounds of collect, wait for finalizers and a 100 ms pause let any
                ' runtime-callable wrappers still referencing the report be finalized before the
                ' temp files are deleted below.
                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()
                System.Threading.Thread.Sleep(100)
                System.GC.Collect()
                System.GC.WaitForPendingFinalizers()
                System.Threading.Thread.Sleep(100)

                    ' Both temp files are removed whatever the outcome, while the backup copy in
                    ' KatalogKopia is kept.
                    DelFile(flZawartoscTMPFile)
                    DelFile(flZawartoscZwolnijPamiec)

                    Try
                        ' ClearPool drops the pooled physical connection for this connection
                        ' string, and Close/Dispose release the object. Errors are ignored because
                        ' the result message is already decided.
                        SqlConnection.ClearPool(SqlConn)
                        SqlConn.Close()
                        SqlConn.Dispose()
                    Catch ex As Exception

                    End Try

                    Try
                        ' ClearAllPools empties every SqlClient pool in the process, not only the
                        ' one used here.
                        SqlConnection.ClearAllPools()
                    Catch ex As Exception

                    End Try
                    ' Only a run without errors overwrites sPowod, either with OK or with the
                    ' database-save failure text. Otherwise the first error stays as the result.
                    If Not bcz_OtwarcieRaportuError Then
                        sPowod = If(bcz_Wynik, "<b><g>OK</g></b>", "<b><r>BŁAD</r></b> zapisu poprawionego wzorca do bazy danych")
                    End If

                End With
            Else
                ' Reached when the query returns zero rows or more than one row for page 0.
                Return "<b><r>BŁĄD:</r></b> Nie znaleziono danych pliku wzorca."
            End If
        Else
            Return "<b><r>BŁĄD:</r></b> Błąd odczytu danych wzorca."
        End If

        Return sPowod
    End Function


    ''' <summary>
    ''' Reads the wpl_PlikRaportu blob for one wy_Plik row. The first GetBytes call, with a Nothing
    ''' buffer, returns the total length, the array is sized to it, and a second call copies
    ''' everything in one go. Returns Nothing when there is no row or on any exception, including a
    ''' NULL column, which makes GetBytes throw. IdPliku is an Integer, so only digits end up in the
    ''' SQL text.
    ''' </summary>
    Public Shared Function WczytajCrxRaport(ByVal sqlConn As SqlConnection, ByVal IdPliku As Integer) As Byte()
        Dim DataArray As Byte() = Nothing
        Try
            Dim FileCommand As New SqlCommand("SELECT wpl_PlikRaportu FROM dbo.wy_Plik WHERE wpl_Id = " & IdPliku.ToString(), sqlConn)
            ' SingleRow tells the provider that at most one row is wanted, and the key lookup
            ' returns at most one anyway.
            Dim bw As SqlDataReader = FileCommand.ExecuteReader(CommandBehavior.SingleRow)
            Dim dataLength As Integer

            If bw.Read() Then
                ' A zero-length value gives an empty array here rather than Nothing, and the
                ' caller treats both the same.
                dataLength = CInt(bw.GetBytes(0, 0, Nothing, 0, 0))
                Array.Resize(DataArray, dataLength)
                bw.GetBytes(0, 0, DataArray, 0, dataLength)
            End If

            bw.Close()
            FileCommand.Dispose()

        Catch e As Exception
            DataArray = Nothing
        End Try

        Return DataArray

    End Function

    ''' <summary>
    ''' Deletes a file if it exists and ignores every error (a locked file, a bad path, Nothing), so
    ''' callers can use it for best-effort cleanup.
    ''' </summary>
    Public Shared Sub DelFile(ByVal flName As String)
        Try
            If IO.File.Exists(flName) Then IO.File.Delete(flName)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Measures the current header (CoPodac 1) or page footer (CoPodac 2) in twips. WartMin
    ''' receives the smallest allowed value, WartAkt the current value, and SekcjaDoZmianyWysokosci
    ''' the number of the section whose height may be changed. Returns False, with WartMin and
    ''' WartAkt at -1 and the section number untouched, when the expected layout is not found or
    ''' Crystal throws.
    ''' </summary>
    Public Shared Function CrxAktualneParametryNaglStopka(ByVal CrxR As CRAXDRT.Report, ByVal CoPodac As Integer, ByRef WartMin As Decimal, ByRef WartAkt As Decimal, ByRef SekcjaDoZmianyWysokosci As Integer) As Boolean
        Dim sekcje As CRAXDRT.Sections
        Dim Wynik As Boolean = False
        Dim wNaglWys As Integer = 0, wNaglWysWys As Integer = 0
        Dim bNaglow As Boolean = False, bNaglowZNajd As Boolean = False
        WartMin = -1
        WartAkt = -1

        Try
            ' Header mode in the RH area: heights are summed from the section named ReportHeader
            ' up to and including SecDataWyst, counting only sections that are not suppressed and
            ' not underlaid. The first section without any objects is taken as the spacer whose
            ' height can change.
            If CoPodac = 1 Then
                sekcje = CrxR.Areas("RH").Sections

                For Each sekc As CRAXDRT.Section In sekcje
                    If sekc.Name = "ReportHeader" Then bNaglow = True
                    If bNaglow Then
                        If Not sekc.Suppress AndAlso Not sekc.UnderlaySection Then
                            wNaglWys += sekc.Height
                        End If
                    End If
                    ' The check comes after the height was added, so SecDataWyst itself is still
                    ' counted before summing stops.
                    If sekc.Name = "SecDataWyst" Then bNaglow = False
                    ' Example: ReportHeader 1000, SecDataWyst 500, then an empty section of 300
                    ' twips. The result is WartMin 1500 (the fixed part), WartAkt 1800 and the
                    ' empty section's number. When no empty section exists, header mode fails.
                    If sekc.ReportObjects.Count = 0 Then
                        wNaglWysWys = wNaglWys + sekc.Height
                        SekcjaDoZmianyWysokosci = sekc.Number
                        bNaglowZNajd = True
                        Exit For
                    End If
                Next

                If bNaglowZNajd Then
                    WartMin = wNaglWys
                    WartAkt = wNaglWysWys
                    Wynik = True
                Else
                    Wynik = False
                End If
            End If


            If CoPodac = 2 Then 'Zwraca wysokość stopki. wNaglWysWys - zawiera wyliczoną najwyższą pozycję na stronie + wysokosc stopki
                'U PF musi być jedna sekcja "PageFooter"

                sekcje = CrxR.Areas("PF").Sections
                ' Each loop pass overwrites the height and section number, so the last section in
                ' the PF area is the one reported and changed. Success only needs some section in
                ' the area to be named PageFooter.
                For Each sekc As CRAXDRT.Section In sekcje
                    wNaglWysWys = sekc.Height
                    If sekc.Name = "PageFooter" Then bNaglow = True
                    SekcjaDoZmianyWysokosci = sekc.Number
                Next

                If bNaglow Then
                    ' CrxCmToTwip(0.6) = Int(0.6 / 2.54 × 1440) = Int(340.16) = 340 twips is the
                    ' smallest footer height accepted.
                    WartMin = CrxCmToTwip(0.6D) 'Wiadomo z praktyki, ze tyle to minimum musi być, żeby zmieścić skidki
                    WartAkt = wNaglWysWys

                    Wynik = True
                Else
                    Wynik = False
                End If
            End If


        Catch e As Exception
            Wynik = False
        End Try

        Return Wynik
    End Function

    ''' <summary>
    ''' Converts twips to centimetres rounded to two decimals, using 1440 twips per inch and 2.54 cm
    ''' per inch. Example: 567 → 567 × 2.54 / 1440 = 1.0002 → 1.00.
    ''' </summary>
    Public Shared Function CrxTwipToCm(ByVal parVal As Integer) As Decimal
        Return Math.Round((parVal * 2.54) / 1440, 2)
    End Function

    ''' <summary>
    ''' Converts centimetres to twips and truncates with Int. Example: 1 cm → 566.93 → 566 twips, so
    ''' a value converted there and back can lose a twip.
    ''' </summary>
    Private Shared Function CrxCmToTwip(ByVal parVal As Decimal) As Integer
        Return Int((parVal / 2.54) * 1440)
    End Function

    ''' <summary>
    ''' Sets the header and/or page-footer height from values given in hundredths of a centimetre.
    ''' Returns "" on success or the first error text, and the footer is only handled when the
    ''' header step produced no error. CrxR is passed ByRef, but no new object is assigned to it, so
    ''' only the report's own contents change.
    ''' </summary>
    Private Function CrxZmienNaglowekStopka(ByRef CrxR As CRAXDRT.Report, ByVal bch_crx_NagStop_Naglowek As Boolean, ByVal bch_crx_NagStop_Stopka As Boolean, ByVal inum_crx_NagStop_NagNowa As Integer, ByVal inum_crx_NagStop_StoNowa As Integer) As String
        Dim sekcje As CRAXDRT.Sections
        Dim sekc As CRAXDRT.Section
        Dim sWynik As String = ""
        Dim parWartMin As Decimal = -1, parWartAkt As Decimal = -1, parSekcja As Integer = -1
        Dim bNaglZm As Integer
        Dim bZmiana As Boolean

        If bch_crx_NagStop_Naglowek Then 'Jeżeli zmiana wysokości nagłówka
            bZmiana = False : parWartMin = -1 : parWartAkt = -1 : parSekcja = -1
            ' The new height arrives in hundredths of a centimetre. For example, 300 (3 cm) gives
            ' Int(1700.78) = 1700 twips.
            bNaglZm = CrxCmToTwip(inum_crx_NagStop_NagNowa / 100)
            ' parSekcja > 0 additionally requires that a real section number was found, since the
            ' helper may succeed without setting it to anything useful.
            If CrxAktualneParametryNaglStopka(CrxR, 1, parWartMin, parWartAkt, parSekcja) AndAlso parSekcja > 0 Then
                ' The request is the total header height. Only the spacer section is resized, to
                ' the request minus the fixed part, so the sum comes out as requested. Example:
                ' fixed part 1500 and request 300 (1700 twips) give a spacer of 200. A request
                ' below the fixed part is rejected.
                If bNaglZm >= parWartMin Then
                    Try
                        sekcje = CrxR.Areas("RH").Sections
                        For Each sekc In sekcje
                            ' The loop has no Exit For, so every section carrying this number is
                            ' given the new height.
                            If sekc.Number = parSekcja Then sekc.Height = bNaglZm - parWartMin : bZmiana = True
                        Next
                        If Not bZmiana Then
                            sWynik = "<b><r>BŁĄD</r></b> Nie znaleziono sekcji do zmiany wysokości nagłówka"
                        End If
                    Catch ex As Exception
                        sWynik = "<b><r>BŁĄD</r></b> ustawianiania wysokości nagłówka. Opis błędu: " & ex.Message
                    End Try
                Else
                    sWynik = "<b><r>BŁĄD:</r></b> Wysokość nagłówka raportu zbyt mała, poniżej wartości minimalnej"
                End If
            Else
                sWynik = "<b><r>BŁĄD</r></b> pobrania danych wartości nagłówka i sekcji do zmiany wysokości nagłówka"
            End If
        End If

        If String.IsNullOrEmpty(sWynik) Then
            If bch_crx_NagStop_Stopka Then 'Jeżeli zmiana wysokości stopki
                bZmiana = False : parWartMin = -1 : parWartAkt = -1 : parSekcja = -1
                ' For the footer the whole section takes the requested height, and it must reach
                ' the 340-twip minimum. For example, 50 (0.5 cm) gives 283 twips and is rejected.
                bNaglZm = CrxCmToTwip(inum_crx_NagStop_StoNowa / 100)
                If CrxAktualneParametryNaglStopka(CrxR, 2, parWartMin, parWartAkt, parSekcja) AndAlso parSekcja > 0 Then
                    If bNaglZm >= parWartMin Then
                        Try
                            sekcje = CrxR.Areas("PF").Sections
                            For Each sekc In sekcje
                                ' Unlike the header, the footer section receives the full
                                ' converted value, because the whole footer is a single section.
                                If sekc.Number = parSekcja Then sekc.Height = bNaglZm : bZmiana = True : Exit For
                            Next
                            If Not bZmiana Then
                                sWynik = "<b><r>BŁĄD</r></b> Nie znaleziono sekcji do zmiany wysokości stopki"
                            End If
                        Catch ex As Exception
                            sWynik = "<b><r>BŁĄD</r></b> ustawianiania wysokości stopki. Opis błędu: " & ex.Message
                        End Try
                    Else
                        sWynik = "<b><r>BŁĄD:</r></b> Wysokość stopki strony zbyt mała, poniżej wartości minimalnej"
                    End If
                Else
                    sWynik = "<b><r>BŁĄD</r></b> pobrania danych wartości stopki i sekcji do zmiany wysokości nagłówka"
                End If
            End If
        End If
        Return sWynik
    End Function

    ''' <summary>
    ''' Hides (CoRobic 1) or restores (CoRobic 2) the two signature boxes in the report-footer
    ''' section SecWystOdebr by moving named objects and changing the section height. Returns "" on
    ''' success, an INFO text when the boxes are already in the requested state, or an error. All
    ''' three of those outcomes except "" stop the save in crx_PrzerobWzorce. When no section with
    ''' that name exists, nothing changes and "" is returned.
    ''' </summary>
    Private Function CrxUsunKwadratyPodpisy(ByRef CrxR As CRAXDRT.Report, ByVal CoRobic As Integer) As String
        ' Twip constants: 560 is the box height kept when a box is collapsed and hidden, and
        ' 1615/1618 are the fixed box-bottom and caption-top positions used when restoring.
        Const uiWysProstokat As UInteger = 560
        Const uiProsArTopBezPodp As UInteger = 1618
        Const uiProsArBottomBezPodp As UInteger = 1615

        Dim sWynik As String = ""
        Try
            Dim sekcje As CRAXDRT.Sections
            Dim sekc As CRAXDRT.Section

            Dim crx_NaglowekOdbTekst, crx_StopkaOdbTekst, crx_NaglowekUpowTekst, crx_NaglowekWystTekst, crx_StopkaOdebrTexst As CRAXDRT.TextObject
            Dim crx_NaglowekOdbFields, crx_NaglowekWystFlds As CRAXDRT.FieldObject
            Dim crx_ProstokatWyst, crx_ProstokatOdeb As CRAXDRT.BoxObject

            crx_NaglowekOdbTekst = Nothing
            crx_StopkaOdbTekst = Nothing
            crx_NaglowekUpowTekst = Nothing
            crx_NaglowekWystTekst = Nothing
            crx_StopkaOdebrTexst = Nothing
            crx_ProstokatWyst = Nothing
            crx_ProstokatOdeb = Nothing

            crx_NaglowekOdbFields = Nothing
            crx_NaglowekWystFlds = Nothing

            sekcje = CrxR.Areas("RF").Sections
            For Each sekc In sekcje
                If sekc.Name = "SecWystOdebr" Then
                    ' Objects are matched by both name and kind. For the second box, whichever of
                    ' Box4, Box1 or Box2 comes last in the collection is kept.
                    For Each crx_obiekt As CRAXDRT.IReportObject In sekc.ReportObjects
                        If crx_obiekt.Name = "TxtPodpisOdb" And crx_obiekt.Kind = CRAXDRT.CRObjectKind.crTextObject Then crx_NaglowekOdbTekst = crx_obiekt
                        If crx_obiekt.Name = "Box3" And crx_obiekt.Kind = CRAXDRT.CRObjectKind.crBoxObject Then crx_ProstokatWyst = crx_obiekt
                        If crx_obiekt.Name = "TxtPodpisWyst" And crx_obiekt.Kind = CRAXDRT.CRObjectKind.crTextObject Then crx_StopkaOdbTekst = crx_obiekt
                        If (crx_obiekt.Name = "Box4" Or crx_obiekt.Name = "Box1" Or crx_obiekt.Name = "Box2") And crx_obiekt.Kind = CRAXDRT.CRObjectKind.crBoxObject Then crx_ProstokatOdeb = crx_obiekt
                        If crx_obiekt.Name = "TxtUpowaznienie" And crx_obiekt.Kind = CRAXDRT.CRObjectKind.crTextObject Then crx_NaglowekUpowTekst = crx_obiekt
                        If crx_obiekt.Name = "FldOdebral" And crx_obiekt.Kind = CRAXDRT.CRObjectKind.crFieldObject Then crx_NaglowekOdbFields = crx_obiekt
                        If crx_obiekt.Name = "FldWystawil" And crx_obiekt.Kind = CRAXDRT.CRObjectKind.crFieldObject Then crx_NaglowekWystFlds = crx_obiekt
                        If crx_obiekt.Name = "TxtWystawil" And crx_obiekt.Kind = CRAXDRT.CRObjectKind.crTextObject Then crx_NaglowekWystTekst = crx_obiekt
                        If crx_obiekt.Name = "TxtOdebral" And crx_obiekt.Kind = CRAXDRT.CRObjectKind.crTextObject Then crx_StopkaOdebrTexst = crx_obiekt
                    Next
                    ' Six objects are mandatory. The authorisation text and the two plain
                    ' "issued/received" captions are optional and are handled with Nothing checks
                    ' below.
                    If crx_NaglowekOdbTekst Is Nothing OrElse crx_StopkaOdbTekst Is Nothing OrElse crx_ProstokatWyst Is Nothing OrElse crx_ProstokatOdeb Is Nothing _
                        OrElse crx_NaglowekOdbFields Is Nothing OrElse crx_NaglowekWystFlds Is Nothing Then
                        sWynik = "<b><r>BŁĄD:</r></b> Nie znaleziono odpowiednich sekcji we wzorcu wydruku aby wykonać operację " & If(CoRobic = 1, "usunięcia", "przywrócenia") & " kwadratów z podpisami"
                    Else
                        If CoRobic = 1 Then
                            ' Hiding only proceeds when both boxes are currently visible, and a
                            ' single hidden box is reported as the INFO case.
                            If (Not crx_ProstokatWyst.Suppress) AndAlso (Not crx_ProstokatOdeb.Suppress) Then
                                crx_ProstokatWyst.Bottom = crx_ProstokatWyst.Top + uiWysProstokat
                                crx_ProstokatWyst.Suppress = True
                                crx_ProstokatOdeb.Bottom = crx_ProstokatOdeb.Top + uiWysProstokat
                                crx_ProstokatOdeb.Suppress = True

                                ' Order matters here. Each caption first takes the top of its name
                                ' field, and then the field is moved 45 twips below the caption's
                                ' new bottom. Example: field top 1200 and caption height 225 put
                                ' the caption at 1200 and the field at 1470.
                                crx_NaglowekOdbTekst.Top = crx_NaglowekOdbFields.Top
                                crx_StopkaOdbTekst.Top = crx_NaglowekWystFlds.Top

                                crx_NaglowekOdbFields.Top = crx_NaglowekOdbTekst.Top + crx_NaglowekOdbTekst.Height + 45
                                crx_NaglowekWystFlds.Top = crx_StopkaOdbTekst.Top + crx_StopkaOdbTekst.Height + 45

                                ' The conditional suppress formula is cleared first, so the text
                                ' is hidden unconditionally and no parameter value can show it
                                ' again.
                                If crx_NaglowekUpowTekst IsNot Nothing Then crx_NaglowekUpowTekst.ConditionFormula("Suppress") = "" : crx_NaglowekUpowTekst.Suppress = True

                                ' sekc still refers to SecWystOdebr from the outer loop. The
                                ' section ends 570 twips below the moved name field. Example:
                                ' field top 1470 and height 225 give 2265.
                                sekc.Height = (crx_NaglowekOdbFields.Top + crx_NaglowekOdbFields.Height) + 570 'Wysokość sekcji musi zmsieścić 570
                            Else
                                sWynik = "<b><r>INFO:</r></b> Wzorzec posiada ukryte kwadraty"


                            End If
                        End If
                        If CoRobic = 2 Then
                            ' Restoring requires both boxes to be hidden, and anything else yields
                            ' the INFO text.
                            If crx_ProstokatWyst.Suppress AndAlso crx_ProstokatOdeb.Suppress Then

                                crx_ProstokatWyst.Bottom = uiProsArBottomBezPodp
                                crx_ProstokatWyst.Suppress = False
                                crx_ProstokatOdeb.Bottom = uiProsArBottomBezPodp
                                crx_ProstokatOdeb.Suppress = False

                                crx_NaglowekOdbTekst.Top = uiProsArTopBezPodp
                                crx_StopkaOdbTekst.Top = uiProsArTopBezPodp

                                ' Name fields go 45 twips under the optional caption texts, or to
                                ' a fixed 335 when the caption does not exist.
                                If crx_NaglowekWystTekst IsNot Nothing Then crx_NaglowekOdbFields.Top = crx_NaglowekWystTekst.Top + crx_NaglowekWystTekst.Height + 45 Else crx_NaglowekOdbFields.Top = 335
                                If crx_StopkaOdebrTexst IsNot Nothing Then crx_NaglowekWystFlds.Top = crx_StopkaOdebrTexst.Top + crx_StopkaOdebrTexst.Height + 45 Else crx_NaglowekWystFlds.Top = 335

                                ' The text is made visible, but the new formula suppresses it
                                ' whenever the BezPodpisu parameter is False, so it only prints
                                ' when that parameter is True.
                                If crx_NaglowekUpowTekst IsNot Nothing Then crx_NaglowekUpowTekst.Suppress = False : crx_NaglowekUpowTekst.ConditionFormula("Suppress") = "{?BezPodpisu}=FALSE" & vbCrLf

                                ' A fixed section height of 1954 twips is restored, regardless of
                                ' the height before hiding.
                                sekc.Height = 1954
                            Else
                                sWynik = "<b><r>INFO:</r></b> Wzorzec posiada aktywne kwadraty"
                            End If
                        End If
                    End If
                    ' Only the first section named SecWystOdebr is processed.
                    Exit For
                End If
            Next

        Catch e As Exception
            Return "<b><r>BŁĄD</r></b> przeróbki wzorca usunięcia kwadratów z podpisami. Opis błędu: " + e.Message
        End Try
        Return sWynik
    End Function

    'Funcja dodająca i zmieniająca właściwości pol odbiorcy NIP, Adres, Lpoczta itp jezeli rózny od platnika
    Private Function CrxDorobOdbiorceWarunek(ByRef CrxR As CRAXDRT.Report, ByVal bNIP As Boolean, ByVal iTypPliku As Integer,
                                             ByVal sSQLDBName As String) As String
        Dim sekcje As CRAXDRT.Sections, sekc As CRAXDRT.Section
        Dim sWynik As String = ""
        Dim ParamF As CRAXDRT.ParameterFieldDefinition
        Dim iWysOdbAdres As Integer
        Dim iLeft As Integer
        Dim iWidth As Integer
        Dim iHeight As Integer
        Dim iWysPustaSekcja As Integer
        Dim iCountIntNumer As Integer = 0
        Dim bNIPOdbiorcyGTisSecExists As Boolean = False
        Dim crx_TableNeww As CRAXDRT.DatabaseTable
        Dim crx_TableNagl As CRAXDRT.DatabaseTable
        Dim crx_FieldNagl As CRAXDRT.DatabaseFieldDefinition
        Dim crx_FieldNeww As CRAXDRT.DatabaseFieldDefinition
        Dim i As Integer
        Dim b_FldEwidOdbFound As Boolean
        Dim iTableIndexNagl As Integer
        Dim iTableIndexNew As Integer
        Dim iTableNaglIndex As Integer

        Dim c_conn As String

        Dim iCountCrxSections As Integer = 0

        Try
            sekcje = CrxR.Areas("RH").Sections

            For Each sekc In sekcje
                ' Both named sections must be present in the RH area. The count is simply of
                ' matches, so exactly two matching sections are needed.
                If sekc.Name = "SecFirmyNazwaOdbiorcy" OrElse sekc.Name = "SecFirmyAdresOdbiorcy" Then
                    iCountCrxSections += 1
                End If
            Next

            If iCountCrxSections = 2 Then

                'PODŁĄCZENIE ADR_HISTORIA

                Dim bAdrHistoriFound As Boolean
                Dim bAdrEwidctraFound As Boolean = False

                bAdrHistoriFound = False
                For i = 1 To CrxR.Database.Tables.Count
                    crx_TableNeww = CrxR.Database.Tables.Item(i)

                    ' Table names are compared case-insensitively against the aliases this code
                    ' itself gives (adr_HistoriaOdbRALSAZA) or expects (adr__EwidOdb).
                    If UCase(crx_TableNeww.Name) = UCase("adr__EwidOdb") Then
                        bAdrEwidctraFound = True
                    End If

                    If UCase(crx_TableNeww.Name) = UCase("adr_HistoriaOdbRALSAZA") Then
                        bAdrHistoriFound = True
                    End If

                Next i
                ' Without adr__EwidOdb the adr_Historia path is forced, by changing the local copy
                ' of iTypPliku only, which also selects the adr_HistoriaOdbRALSAZA field in the
                ' NIP formula below.
                If Not bAdrEwidctraFound Then iTypPliku = 107

                If iTypPliku = 107 Then
                    Dim badr_Histori_FldFound As Boolean = False

                    crx_FieldNagl = Nothing
                    crx_FieldNeww = Nothing

                    crx_TableNagl = Nothing
                    crx_TableNeww = Nothing

                    If Not bAdrHistoriFound Then 'Jeżeli nie ma adr_Historii to mamy do czynienia z pierwszym przypadkiem i dorabiamy
                        ' OLE DB string for Crystal's pdsoledb driver. Integrated security is
                        ' added only for Windows auth, and an empty or blank password is passed to
                        ' LogOnServerEx as Nothing.
                        c_conn = "Provider=SQLOLEDB.1;" & If(lbWinAuth, "Integrated Security=SSPI;Persist Security Info=False", "") & ";Initial Catalog=""" & sSQLDBName & """;Data Source=" & lsSqlSrv & ";Use Procedure for Prepare=1;Auto Translate=True;Packet Size=4096;Workstation ID=GETITCYNOZA;Use Encryption for Data=False;TrustServerCertificate=True"
                        CrxR.Application.LogOnServerEx("pdsoledb.dll", lsSqlSrv, sSQLDBName, lsSqlLoign, If(String.IsNullOrEmpty(lsSqlPassWd.Trim), Nothing, lsSqlPassWd), "OLE DB", c_conn)

                        ' The table count before and after Add tells whether exactly one table was
                        ' added. Only then is the last table taken as the new one and renamed to
                        ' the alias the formulas refer to.
                        iTableIndexNagl = CrxR.Database.Tables.Count
                        CrxR.Database.Tables.Add("adr_Historia", "", c_conn, CRAXDRT.CRDatabaseType.crStandardDatabase, "pdsoledb.dll", lsSqlSrv, "OLE DB", sSQLDBName, lsSqlLoign, lsSqlPassWd)
                        iTableIndexNew = CrxR.Database.Tables.Count
                        If iTableIndexNew = iTableIndexNagl + 1 Then
                            crx_TableNeww = CrxR.Database.Tables.Item(iTableIndexNew)
                            crx_TableNeww.Name = "adr_HistoriaOdbRALSAZA"
                            crx_FieldNeww = crx_TableNeww.Fields.GetItemByName("adrh_Id")
                            b_FldEwidOdbFound = True
                        End If

                        ' Naglowek is looked up by alias. A -1 index (not found) leaves the flag
                        ' False, and the link is then refused with an error.
                        iTableNaglIndex = GetTableByName(CrxR, "Naglowek")
                        If iTableNaglIndex > 0 Then
                            crx_TableNagl = CrxR.Database.Tables.Item(iTableNaglIndex)
                            crx_FieldNagl = crx_TableNagl.Fields.GetItemByName("dok_OdbiorcaAdreshId")
                            badr_Histori_FldFound = True
                        End If

                        ' TestConnectivity must also pass, because a link to a table Crystal
                        ' cannot reach would only fail when the report runs.
                        If b_FldEwidOdbFound AndAlso badr_Histori_FldFound AndAlso crx_TableNeww.TestConnectivity Then
                            ' Equal join of Naglowek.dok_OdbiorcaAdreshId to adr_Historia.adrh_Id,
                            ' so each document row gets its recipient's historical address row.
                            CrxR.Database.Links.Add(crx_TableNagl, crx_TableNeww, crx_FieldNagl, crx_FieldNeww, CRAXDRT.CRLinkJoinType.crJTEqual, CRAXDRT.CRLinkLookUpType.crLookupParallelTables)
                        Else
                            'Link do ADRHistoria()
                            sWynik = "<b><r>BŁĄD:</r></b> Nie udało się dodać tabeli adr_Historia lub nie znaleziono odpowienich pól."
                            GoTo PodlOdbZakooncz
                        End If
                    End If


                End If
                ' Gives two parameters, when present, a default when they have none (False for
                ' DrukujPanstwo, "" for kh_NazwaPanstwaOdbiorcy), so the report does not stop on
                ' an unset value. Absent parameters are not created.
                For Each ParamF In CrxR.ParameterFields
                    If UCase(ParamF.ParameterFieldName) = UCase("DrukujPanstwo") Then
                        If IsDBNull(ParamF.DefaultValue) OrElse ParamF.DefaultValue Is Nothing Then
                            ParamF.SetDefaultValue(False, CRAXDRT.CRFieldValueType.crBooleanField)
                        End If

                    End If
                    If UCase(ParamF.ParameterFieldName) = UCase("kh_NazwaPanstwaOdbiorcy") Then
                        If IsDBNull(ParamF.DefaultValue) OrElse ParamF.DefaultValue Is Nothing Then
                            ParamF.SetDefaultValue("", CRAXDRT.CRFieldValueType.crStringField)
                        End If

                    End If
                Next

                For Each sekc In sekcje
                    If sekc.Name = "SecFirmyNazwaOdbiorcy" OrElse sekc.Name = "SecFirmyAdresOdbiorcy" Then
                        sekc.Suppress = False
                        ' The sections are switched from fixed suppression to a formula, hidden
                        ' when payer id equals recipient id, so the recipient block prints only
                        ' for a different recipient.
                        sekc.ConditionFormula("Suppress") = "{Naglowek.dok_PlatnikId}={Naglowek.dok_OdbiorcaId}"
                    End If
                    If sekc.Name = "SecFirmyNIPOdbiorcyGT" Then
                        bNIPOdbiorcyGTisSecExists = True
                    End If

                Next

                'Dodajanie pola NIP
                If bNIP AndAlso Not bNIPOdbiorcyGTisSecExists Then
                    Try

                        ' Fallback geometry in twips, used when the address field FldAdresOdbiorcy
                        ' is not found.
                        iLeft = 6042
                        iWidth = 5016
                        iWysOdbAdres = 0
                        iHeight = 226
                        iWysPustaSekcja = 236


                        ' iCountIntNumer ends as the 1-based position of SecFirmyAdresOdbiorcy and
                        ' is the index passed to Sections.Add. Since it starts at 1 it is always
                        ' positive, and without that section it ends as the section count plus
                        ' one.
                        iCountIntNumer = 1
                        For Each sekc In sekcje
                            If sekc.Name = "SecFirmyAdresOdbiorcy" Then
                                iWysPustaSekcja = sekc.Height
                                For Each ss As CRAXDRT.IReportObject In sekc.ReportObjects 'Szukanie pola adresu odbiorcy
                                    ' Line objects in the address section are hidden.
                                    ' CrxDorobOdbiorceWarunekUsun shows Line2 again when it
                                    ' removes the NIP section.
                                    If ss.Kind = CRAXDRT.CRObjectKind.crLineObject Then ss.Suppress = True
                                    If ss.Name = "FldAdresOdbiorcy" And ss.Kind = CRAXDRT.CRObjectKind.crFieldObject Then
                                        ' The NIP field is placed with the same left, width and
                                        ' height and at the same top as the address field, so it
                                        ' lines up under it in its own section.
                                        iWysOdbAdres = ss.Top : iLeft = ss.Left : iWidth = ss.Width : iHeight = ss.Height
                                        Exit For
                                    End If
                                Next
                                Exit For
                            End If
                            iCountIntNumer += 1
                        Next

                        ' An existing NIPOdbiorcyGT formula is reused. The flag is only consulted
                        ' to skip adding the formula, and the section is added either way.
                        For Each crx_form As CRAXDRT.FormulaFieldDefinition In CrxR.FormulaFields
                            If UCase(crx_form.FormulaFieldName) = UCase("NIPOdbiorcyGT") Then
                                bNIPOdbiorcyGTisSecExists = True
                                Exit For
                            End If
                        Next

                        If Not bNIPOdbiorcyGTisSecExists Then
                            If iTypPliku = 107 Then
                                ' The NIP source follows the address source chosen above:
                                ' adr_HistoriaOdbRALSAZA.adrh_nip for type 107,
                                ' adr__EwidOdb.adr_nip otherwise. Each yields "NIP: " followed by
                                ' the number.
                                CrxR.FormulaFields.Add("NIPOdbiorcyGT", "StringVar nip; nip := ""NIP: ""+{adr_HistoriaOdbRALSAZA.adrh_nip}; nip;")
                            Else
                                CrxR.FormulaFields.Add("NIPOdbiorcyGT", "StringVar nip; nip := ""NIP: ""+{adr__EwidOdb.adr_nip}; nip;")
                            End If
                        End If

                        If iCountIntNumer > 0 Then
                            sekc = sekcje.Add(iCountIntNumer)
                            sekc.Name = "SecFirmyNIPOdbiorcyGT"
                            sekc.Height = iWysPustaSekcja
                            sekc.SuppressIfBlank = False
                            ' The same payer-equals-recipient condition as the other two sections,
                            ' so all three appear or disappear together.
                            sekc.ConditionFormula("Suppress") = "{Naglowek.dok_PlatnikId}={Naglowek.dok_OdbiorcaId}"

                            Dim fl As CRAXDRT.FieldObject = sekc.AddFieldObject("{@NIPOdbiorcyGT}", iLeft, iWysOdbAdres)
                            fl.Name = "Text4NIPOdbGT"
                            fl.HorAlignment = CRAXDRT.CRAlignment.crLeftAlign
                            fl.CanGrow = True
                            fl.TextColor = 0
                            fl.Width = iWidth
                            fl.Height = iHeight
                            fl.Font.Name = "Arial"
                            fl.Font.Charset = 238
                            fl.Font.Size = 10
                            fl.Font.Bold = False


                            'Podłączenie linii
                            Dim ln As CRAXDRT.LineObject = sekc.AddLineObject(iLeft, 10, iLeft + iWidth, 10)
                            ln.Name = "Line3Nip"
                            ln.Suppress = False
                            ln.ExtendToBottomOfSection = True
                            ln.LineStyle = CRAXDRT.CRLineStyle.crLSSingleLine
                            ln.LineColor = 0
                            ln.LineThickness = 10

                        End If
                    Catch e As Exception
                        Return "<b><r>BŁĄD</r></b> dorabiania sekcji NIP Odbiorcy. Opis błędu: " + e.Message
                    End Try
                End If
            Else
                Return "<b><r>BŁĄD:</r></b> Nie znaleziono wymaganych sekcji we wzorcu wydruku Firma Odbiorcy i Adres Odbiorcy (za stary wzorzec)"
            End If

' Target of the GoTo used when adding or linking adr_Historia fails. sWynik then holds the error.
PodlOdbZakooncz:
        Catch e As Exception
            Return "<b><r>BŁĄD</r></b> przeróbki wzorca dorabiania warunku Odbiorcy/NIPu. Opis błędu: " + e.Message
        End Try

        Return sWynik
    End Function

    ''' <summary>
    ''' Undoes CrxDorobOdbiorceWarunek: the name and address sections go back to unconditional
    ''' suppression, the NIP section is deleted, the address line Line2 is shown again and the
    ''' NIPOdbiorcyGT formula is removed. Returns "" on success or an error text.
    ''' </summary>
    Private Function CrxDorobOdbiorceWarunekUsun(ByRef CrxR As CRAXDRT.Report) As String
        Dim sekcje As CRAXDRT.Sections, sekc As CRAXDRT.Section
        Dim sWynik As String = ""
        Dim iCountCrxSections As Integer = 0
        Dim iDelNipIndex As Integer = 1
        Dim iDelNipComm As Integer = 0

        Try
            sekcje = CrxR.Areas("RH").Sections


            ' The sections are only counted when their suppress formula is exactly the one
            ' CrxDorobOdbiorceWarunek writes, so a template with a hand-edited condition fails
            ' this check.
            For Each sekc In sekcje
                If sekc.Name = "SecFirmyNazwaOdbiorcy" OrElse sekc.Name = "SecFirmyAdresOdbiorcy" Then
                    If sekc.ConditionFormula("Suppress") = "{Naglowek.dok_PlatnikId}={Naglowek.dok_OdbiorcaId}" Then
                        iCountCrxSections += 1
                    End If
                End If
                ' The section's 1-based position is recorded for Sections.Delete, and if the name
                ' occurs more than once the last position wins.
                If sekc.Name = "SecFirmyNIPOdbiorcyGT" Then
                    iDelNipComm = iDelNipIndex
                End If
                iDelNipIndex += 1
            Next

            If iCountCrxSections = 2 Then

                For Each sekc In sekcje
                    If sekc.Name = "SecFirmyNazwaOdbiorcy" OrElse sekc.Name = "SecFirmyAdresOdbiorcy" Then
                        If sekc.ConditionFormula("Suppress") = "{Naglowek.dok_PlatnikId}={Naglowek.dok_OdbiorcaId}" Then
                            ' The formula is cleared before Suppress is set, so the sections are
                            ' hidden unconditionally.
                            sekc.ConditionFormula("Suppress") = ""
                            sekc.Suppress = True
                        End If
                    End If
                Next
            Else
                sWynik = "<b><r>BŁĄD:</r></b> Nie znaleziono wymaganych sekcji we wzorcu wydruku Firma Odbiorcy i Adres Odbiorcy"
            End If

            ' The NIP section is removed even when the two-section check above failed. That run
            ' still returns an error, so crx_PrzerobWzorce does not save it.
            If iDelNipComm > 0 Then
                sekcje.Delete(iDelNipComm)
                For Each sekc In sekcje
                    If sekc.Name = "SecFirmyAdresOdbiorcy" Then

                        For Each ss As CRAXDRT.IReportObject In sekc.ReportObjects 'Szukanie pola adresu odbiorcy
                            ' Only Line2 is shown again, although CrxDorobOdbiorceWarunek hid
                            ' every line object in the address section.
                            If ss.Name = "Line2" And ss.Kind = CRAXDRT.CRObjectKind.crLineObject Then
                                ss.Suppress = False
                                Exit For
                            End If
                        Next
                        Exit For
                    End If
                Next
            End If

            Dim iDelFormIndex As Integer = 1
            Dim iDelFormIndexF As Integer = 0
            ' cf has no declared type, so formulafieldName is resolved at run time. The position
            ' found is the 1-based index used by Delete.
            For Each cf In CrxR.FormulaFields
                If cf.formulafieldName.ToUpper = "NIPOdbiorcyGT".ToUpper Then
                    iDelFormIndexF = iDelFormIndex
                    Exit For
                End If
                iDelFormIndex += 1
            Next
            If iDelFormIndexF > 0 Then CrxR.FormulaFields.Delete(iDelFormIndexF)
        Catch e As Exception
            Return "<b><r>BŁĄD</r></b> przeróbki wzorca. Opis błędu: " + e.Message
        End Try
        Return sWynik
    End Function

    ''' <summary>
    ''' Adds an RH section with a caption that prints only when the new Boolean parameter
    ''' MechanizmPP is True. icmbM_crx_mpp 1 adds it with a caption chosen by language, 3 adds it
    ''' only for language 21 (the message calls any other language non-Polish), and any other value
    ''' adds it with the default Polish caption. An existing MechanizmPP parameter or SecMechanizmPP
    ''' section returns a message instead, and like the skip message it is non-empty, so
    ''' crx_PrzerobWzorce saves nothing.
    ''' </summary>
    Private Function CrxDorobMPP(ByRef CrxR As CRAXDRT.Report, IdJezyka As Integer, icmbM_crx_mpp As Integer) As String
        Dim sWynik As String = ""

        Dim sekcje As CRAXDRT.Sections

        Dim sNazwaOpcji As String = "mechanizm podzielonej płatności"

        Select Case icmbM_crx_mpp
            Case 1 'Jeżeli dorabianie opcji MPP
                'Jeżeli do polska wersja wzorca, to nic nie robimy
                If IdJezyka = 7 Then 'Jeżeli to niemiecka wersja wzorca to używamy niemieckiej wesji tekstu
                    ' Language 7 gets a German caption and 9 an English one, each followed by the
                    ' Polish term. Every other language keeps the Polish text.
                    sNazwaOpcji = "geteilte Zahlungsmethode / mechanizm podzielonej płatności"
                End If
                If IdJezyka = 9 Then 'Jeżeli to angielska wersja wzorca to używamy angielskiej wesji tekstu
                    sNazwaOpcji = "split payment method / mechanizm podzielonej płatności"
                End If
            Case 3
                If IdJezyka <> 21 Then
                    ' This is not marked as an error, but being non-empty it still stops the save
                    ' in crx_PrzerobWzorce.
                    Return "Inna wersja językowa wzorca niż polska. Wybrano pominięcie dorabiania opcji MPP"
                End If
        End Select

        'Sprawdzanie, czy parametr istnieje
        Try

            ' The sections are read here so that the section check below and the final Add use the
            ' same collection.
            sekcje = CrxR.Areas("RH").Sections

            For Each pf As CRAXDRT.ParameterFieldDefinition In CrxR.ParameterFields
                If pf.ParameterFieldName = "MechanizmPP" Then
                    Return "Wzorzec posiada obsługę mechanizmu MPP"
                End If
            Next
        Catch ex As Exception
            Return "<b><r>BŁĄD</r></b> sprawdzania istnienia parametru MechanizmPP. Opis błędu: " & ex.Message
        End Try

        'Sprawdzanie czy Sekcja istnieje
        Try
            For Each sekc As CRAXDRT.Section In sekcje
                If sekc.Name = "SecMechanizmPP" Then
                    Return "Wzorzec posiada obsługę mechanizmu MPP"
                End If
            Next
        Catch ex As Exception
            Return "<b><r>BŁĄD</r></b> sprawdzania istnienia sekcji MPP. Opis błędu: " & ex.Message
        End Try

        'Dorabianie sekcji MPP
        Try
            ' Default False keeps the section hidden until a caller sets the parameter.
            Dim pf As CRAXDRT.ParameterFieldDefinition = CrxR.ParameterFields.Add("MechanizmPP", CRAXDRT.CRFieldValueType.crBooleanField)
            pf.SetDefaultValue(False, CRAXDRT.CRFieldValueType.crBooleanField)

            Dim crx_SekcjaMPP As CRAXDRT.Section
            ' Add without an index appends the section at the end of the RH area.
            crx_SekcjaMPP = sekcje.Add()
            crx_SekcjaMPP.Name = "SecMechanizmPP"
            crx_SekcjaMPP.Height = 300
            ' The section is hidden unless MechanizmPP is True.
            crx_SekcjaMPP.ConditionFormula("Suppress") = "not {?MechanizmPP}"

            ' The caption sits at left 320, top 45 twips and is 10694 twips wide, so the centred
            ' text is centred across that width.
            Dim crxTxtM As CRAXDRT.TextObject = crx_SekcjaMPP.AddTextObject(
                sNazwaOpcji,
                320, 45)

            With crxTxtM
                .Name = "Text4MPP"
                .HorAlignment = CRAXDRT.CRAlignment.crHorCenterAlign
                .CanGrow = False
                .TextColor = 0
                .Width = 10694
                .Height = 225
                .Font.Name = "Arial"
                .Font.Charset = 238
                .Font.Size = 10
                .Font.Bold = True
            End With

        Catch exCreate As Exception
            Return "<b><r>BŁĄD</r></b> dorabiania sekcji MPP. Opis błędu: " & exCreate.Message
        End Try

        Return sWynik

    End Function

    ''' <summary>
    ''' Runs the KSeF steps in a fixed order, each only while no earlier step has failed: three
    ''' parameters, three QR subreports (one per KSeF variant 1 to 3), then the KSeF number field.
    ''' The result is "" on success or the first failure text. The subreports must exist as
    ''' KSeFSection.rpt, KSeFSectionV2.rpt and KSeFSectionV3.rpt in sKsefDIR.
    ''' </summary>
    Private Function CrxDorobKSeF(ByRef CrxRep As CRAXDRT.Report, DBName As String, sKsefDIR As String, iTypPliku As Integer, iIdJezyka As Integer, bMalyQR As Boolean, bImportPonownyQR As Boolean) As String
        Dim sWynik As String = ""

        Try
            'Sprawdzanie, czy parametr istnieje
            If String.IsNullOrEmpty(sWynik) Then sWynik = If(CrxAddKSEFParametr(CrxRep, "KSeFQR_Offline", CRAXDRT.CRFieldValueType.crBooleanField), "", "Błąd dodania parametru KSeFQR_Offline.")
            If String.IsNullOrEmpty(sWynik) Then sWynik = If(CrxAddKSEFParametr(CrxRep, "KSeFVariant", CRAXDRT.CRFieldValueType.crNumberField), "", "Błąd dodania parametru KSeFVariant.")
            If String.IsNullOrEmpty(sWynik) Then sWynik = If(CrxAddKSEFParametr(CrxRep, "KSeFFormaDokumentowania", CRAXDRT.CRFieldValueType.crNumberField), "", "Błąd dodania parametru KSeFFormaDokumentowania.")
            ' The variant number becomes each subreport section's suppress condition, so at print
            ' time only the section whose number equals the KSeFVariant parameter is visible.
            If String.IsNullOrEmpty(sWynik) Then sWynik = CrxAddSubRepKSEF(CrxRep, IO.Path.Combine(sKsefDIR, "KSeFSection.rpt"), 1, iIdJezyka, bMalyQR, bImportPonownyQR)
            If String.IsNullOrEmpty(sWynik) Then sWynik = CrxAddSubRepKSEF(CrxRep, IO.Path.Combine(sKsefDIR, "KSeFSectionV2.rpt"), 2, iIdJezyka, bMalyQR, bImportPonownyQR)
            If String.IsNullOrEmpty(sWynik) Then sWynik = CrxAddSubRepKSEF(CrxRep, IO.Path.Combine(sKsefDIR, "KSeFSectionV3.rpt"), 3, iIdJezyka, bMalyQR, bImportPonownyQR)
            ' The class fields are passed in explicitly, but they are the same values
            ' crx_PrzerobWzorce stored for this call.
            If String.IsNullOrEmpty(sWynik) Then sWynik = CrxAddKSeFNumber(CrxRep, lsSqlSrv, lbWinAuth, DBName, lsSqlLoign, lsSqlPassWd, iTypPliku, iIdJezyka)
        Catch ex As Exception
            sWynik = "<b><r>BŁĄD</r></b> dorabiania KSeF. Opis błędu: " & ex.Message
        End Try
        Return sWynik
    End Function

    ''' <summary>
    ''' Returns the 1-based index of a field in a Crystal table, matching either the bare name or
    ''' the "{table.field}" form, case-insensitively. Example: in table Naglowek the request
    ''' "dok_id" matches "dok_Id" or "{Naglowek.dok_Id}". Returns -1 when nothing matches or Crystal
    ''' throws.
    ''' </summary>
    Private Function GetFieldByName(table As CRAXDRT.DatabaseTable, _
      fieldName As String) As Integer
        Try
            Dim j As Integer
            For j = 1 To table.Fields.Count
                If UCase(table.Fields.Item(j).Name) = UCase(fieldName) _
                               Or UCase(table.Fields.Item(j).Name) = UCase("{" & table.Name & "." & fieldName & "}") _
                Then
                    Return j

                End If
            Next j
        Catch
        End Try
        Return -1
    End Function
    ''' <summary>
    ''' Returns the 1-based index of the first table whose alias equals tableName ignoring case, or
    ''' -1 when none does or Crystal throws. Callers must test for a positive value before using it
    ''' with Tables.Item.
    ''' </summary>
    Private Function GetTableByName(report As CRAXDRT.Report, tableName As String) As Integer
       

        Try
            Dim j As Integer
            For j = 1 To report.Database.Tables.Count
                If UCase(report.Database.Tables.Item(j).Name) = UCase(tableName) Then
                    Return j
                End If
            Next j
        Catch
        End Try
        Return -1
    End Function


    ''' <summary>
    ''' Adds the NumerKSeF formula and a section showing it. When the formula does not exist yet, it
    ''' also adds and links three database tables: dok__dokument as dok__dokumentKSEF,
    ''' ksef_NumerKSeF as ksef_NumerKSeF_RALSAZA, and, for type 107, a second ksef_NumerKSeF as
    ''' ksef_doNumerKSeF_RALSAZA for the corrected document. A report that already has the formula
    ''' only gets the section check. Returns "" or the first error, and link failures jump straight
    ''' to the final return.
    ''' </summary>
    Private Function CrxAddKSeFNumber(ByRef CrxR As CRAXDRT.Report, sSQLSrv As String, bSQLWinAuth As Boolean, sSQLDBName As String, sSQLLogin As String, sSQLPasswd As String, iTypPliku As Integer, iIdJezyka As Integer) As String
        Dim sWynik As String = ""

        Try
            Dim iTableIndexAdd As Integer
            Dim crx_fld_Naglowek As CRAXDRT.DatabaseFieldDefinition
            Dim crx_fld_DokId As CRAXDRT.DatabaseFieldDefinition
            Dim crx_fld_DokNumer As CRAXDRT.DatabaseFieldDefinition
            Dim crx_fld_DokDoNumer As CRAXDRT.DatabaseFieldDefinition
            Dim crx_fld_Numer As CRAXDRT.DatabaseFieldDefinition
            Dim crx_fld_doNumer As CRAXDRT.DatabaseFieldDefinition

            Dim crx_Tbl_Naglowek As CRAXDRT.DatabaseTable
            Dim crx_Tbl_Dokument As CRAXDRT.DatabaseTable
            Dim crx_Tbl_Numer As CRAXDRT.DatabaseTable
            Dim crx_tbl_doNumer As CRAXDRT.DatabaseTable

            Dim crx_fb As CRAXDRT.FormulaFieldDefinition

            Dim bNumerIst As Boolean

            ' The texts include their own double quotes because they are pasted into the Crystal
            ' formula as string literals.
            Dim sNumerKSeF = Chr(34) & "Numer KSeF: " & Chr(34)
            Dim sNumerKSeFOFF1 = Chr(34) & "Wystawiono w trybie offline24" & Chr(34)
            Dim sNumerKSeFOFF2 = Chr(34) & "Wystawiono w trybie awarii KSeF" & Chr(34)

            Dim crx_Sec As CRAXDRT.Section
            ' Language 7 gets German and 9 English texts, and every other id keeps the Polish
            ' defaults.
            Select Case iIdJezyka
                Case 7 'Niemiecki
                    sNumerKSeF = Chr(34) & "KSeF-Nummer: " & Chr(34)
                    sNumerKSeFOFF1 = Chr(34) & "Im Offline-Modus ausgestellt" & Chr(34)
                    sNumerKSeFOFF2 = Chr(34) & "Im KSeF-Ausfallmodus ausgestellt" & Chr(34)

                Case 9 'Angielski
                    sNumerKSeF = Chr(34) & "KSeF number: " & Chr(34)
                    sNumerKSeFOFF1 = Chr(34) & "Issued in offline mode" & Chr(34)
                    sNumerKSeFOFF2 = Chr(34) & "Issued in KSeF failure mode" & Chr(34)
            End Select

            bNumerIst = False

            'Jeżeli Pole formuły numerKSEF już istnieje, to nic nie robimy
            For Each crx_fb In CrxR.FormulaFields
                ' The check ignores case. An existing NumerKSeF formula is taken as proof that the
                ' tables and links are in place, and both the table work and the formula creation
                ' are skipped.
                If crx_fb.FormulaFieldName.ToUpper = "NumerKSeF".ToUpper Then
                    bNumerIst = True
                End If
            Next

            If Not bNumerIst Then

                Dim bHasDOK_DOKUMENTKSEF As Boolean = False
                Dim bHasDOK_DOKUMENTKSEFNumerKSeF As Boolean = False
                Dim bHasdok_DoNumerKSeFId As Boolean = False

                Dim bHasksef_NumerKSeF_RALSAZA As Boolean = False
                Dim bHasksef_NumerKSeF_RALSAZAKorekta As Boolean = False

                For Each crx_TabS As CRAXDRT.DatabaseTable In CrxR.Database.Tables
                    If crx_TabS.Name.ToUpper = "dok__dokumentKSEF".ToUpper Then
                        bHasDOK_DOKUMENTKSEF = True
                        If GetFieldByName(crx_TabS, "dok_NumerKSeF") > 0 Then bHasDOK_DOKUMENTKSEFNumerKSeF = True
                        If GetFieldByName(crx_TabS, "dok_DoNumerKSeFId") > 0 Then bHasdok_DoNumerKSeFId = True
                    End If
                    If crx_TabS.Name.ToUpper = "ksef_NumerKSeF_RALSAZA".ToUpper Then bHasksef_NumerKSeF_RALSAZA = True
                    If crx_TabS.Name.ToUpper = "ksef_doNumerKSeF_RALSAZA".ToUpper Then bHasksef_NumerKSeF_RALSAZAKorekta = True
                Next

                ' A report that already aliases dok__dokumentKSEF but has neither KSeF id field
                ' cannot be extended automatically, and the method stops with a message.
                If bHasDOK_DOKUMENTKSEF AndAlso Not bHasDOK_DOKUMENTKSEFNumerKSeF AndAlso Not bHasdok_DoNumerKSeFId Then
                    Return "W raporcie istnieje tabela dok__dokument jako dok__dokumentKSEF, ale nie ma w niej pola dok_NumerKSeF oraz dok_DoNumerKSeFId. Automaycznie nie można dodać Numeru KSEF."
                End If

                Dim c_conn As String
                c_conn = "Provider=SQLOLEDB.1;" & If(bSQLWinAuth, "Integrated Security=SSPI;Persist Security Info=False", "") & ";Initial Catalog=""" & sSQLDBName & """;Data Source=" & sSQLSrv & ";Use Procedure for Prepare=1;Auto Translate=True;Packet Size=4096;Workstation ID=GETITCYNOZA;Use Encryption for Data=False;TrustServerCertificate=True"
                CrxR.Application.LogOnServerEx("pdsoledb.dll", sSQLSrv, sSQLDBName, sSQLLogin, If(String.IsNullOrEmpty(sSQLPasswd), Nothing, sSQLPasswd), "OLE DB", c_conn)

                ' As elsewhere, the count before and after Add confirms that exactly one table was
                ' added before the last table is treated as the new one.
                iTableIndexAdd = CrxR.Database.Tables.Count
                CrxR.Database.Tables.Add("dok__dokument", "", c_conn, CRAXDRT.CRDatabaseType.crStandardDatabase, "pdsoledb.dll", sSQLSrv, "OLE DB", sSQLDBName, sSQLLogin, sSQLPasswd)
                Dim bNagIDFound As Boolean = False
                Dim bTabelaOk As Boolean = False
                Dim bTabelaOkTo As Boolean = False
                Dim bOldTblFound As Boolean = False
                Dim bOldTblFoundTo As Boolean = False
                Dim bKorTblFound As Boolean = False

                crx_fld_Naglowek = Nothing
                crx_fld_DokNumer = Nothing
                crx_fld_DokDoNumer = Nothing
                crx_fld_DokId = Nothing
                crx_fld_Numer = Nothing
                crx_fld_doNumer = Nothing

                crx_Tbl_Naglowek = Nothing
                crx_Tbl_Dokument = Nothing
                crx_Tbl_Numer = Nothing
                crx_tbl_doNumer = Nothing

                Dim iTableIndexNumer As Integer = CrxR.Database.Tables.Count
                Dim iTableIndexDok As Integer
                If iTableIndexNumer = iTableIndexAdd + 1 Then
                    crx_Tbl_Dokument = CrxR.Database.Tables.Item(iTableIndexNumer)
                    ' The new table is renamed to the alias that the links and formulas below use.
                    crx_Tbl_Dokument.Name = "dok__dokumentKSEF"
                    crx_fld_DokId = crx_Tbl_Dokument.Fields.GetItemByName("dok_Id")
                    crx_fld_DokNumer = crx_Tbl_Dokument.Fields.GetItemByName("dok_NumerKSeFId")
                    ' Only type 107 needs the id of the corrected document's KSeF number, so
                    ' bTabelaOkTo stays False for other types.
                    If iTypPliku = 107 Then
                        crx_fld_DokDoNumer = crx_Tbl_Dokument.Fields.GetItemByName("dok_DoNumerKSeFId")
                        bTabelaOkTo = True
                    End If
                    bOldTblFound = True
                    bTabelaOk = True
                End If

                'Dodawanie dla zwykłych dokumentu
                If Not bHasksef_NumerKSeF_RALSAZA Then
                    iTableIndexAdd = CrxR.Database.Tables.Count
                    CrxR.Database.Tables.Add("ksef_NumerKSeF", "", c_conn, CRAXDRT.CRDatabaseType.crStandardDatabase, "pdsoledb.dll", sSQLSrv, "OLE DB", sSQLDBName, sSQLLogin, sSQLPasswd)
                    iTableIndexNumer = CrxR.Database.Tables.Count
                    If iTableIndexNumer = iTableIndexAdd + 1 Then
                        crx_Tbl_Numer = CrxR.Database.Tables.Item(iTableIndexNumer)
                        crx_Tbl_Numer.Name = "ksef_NumerKSeF_RALSAZA"
                        crx_fld_Numer = crx_Tbl_Numer.Fields.GetItemByName("ksefnr_Id")
                        bOldTblFoundTo = True
                    End If
                End If

                'Dodawanie dla korekty
                If (iTypPliku = 107) AndAlso Not bHasksef_NumerKSeF_RALSAZAKorekta Then
                    iTableIndexAdd = CrxR.Database.Tables.Count
                    CrxR.Database.Tables.Add("ksef_NumerKSeF", "", c_conn, CRAXDRT.CRDatabaseType.crStandardDatabase, "pdsoledb.dll", sSQLSrv, "OLE DB", sSQLDBName, sSQLLogin, sSQLPasswd)
                    iTableIndexNumer = CrxR.Database.Tables.Count
                    If iTableIndexNumer = iTableIndexAdd + 1 Then
                        crx_tbl_doNumer = CrxR.Database.Tables.Item(iTableIndexNumer)
                        crx_tbl_doNumer.Name = "ksef_doNumerKSeF_RALSAZA"
                        crx_fld_doNumer = crx_tbl_doNumer.Fields.GetItemByName("ksefnr_Id")
                        bKorTblFound = True
                    End If
                End If

                iTableIndexDok = GetTableByName(CrxR, "Naglowek")

                If iTableIndexDok > 0 Then
                    crx_Tbl_Naglowek = CrxR.Database.Tables.Item(iTableIndexDok)
                    crx_fld_Naglowek = crx_Tbl_Naglowek.Fields.GetItemByName("dok_Id")
                    bNagIDFound = True
                End If

                'Podłączenie tabeli dok__dokumentKSEF do nagłówka dokumentu
                If bOldTblFound AndAlso bNagIDFound AndAlso crx_Tbl_Dokument.TestConnectivity Then
                    CrxR.Database.Links.Add(crx_Tbl_Naglowek, crx_Tbl_Dokument, crx_fld_Naglowek, crx_fld_DokId, _
                    CRAXDRT.CRLinkJoinType.crJTEqual, CRAXDRT.CRLinkLookUpType.crLookupParallelTables)
                Else
                    sWynik = "<b><r>BŁĄD:</r></b> Nie udało się dodać tabeli dok__dokument lub nie znaleziono odpowienich pól."
                    GoTo Koniec
                End If

                'Podlączenie tabeli ksef_NumerKSeF_RALSAZA dla drukowania numerów KSeF
                If bOldTblFoundTo AndAlso bTabelaOk AndAlso crx_Tbl_Numer.TestConnectivity Then
                    ' Joins dok_NumerKSeFId to ksefnr_Id, so each document gets its KSeF number
                    ' row.
                    CrxR.Database.Links.Add(crx_Tbl_Dokument, crx_Tbl_Numer, crx_fld_DokNumer, crx_fld_Numer, _
                     CRAXDRT.CRLinkJoinType.crJTEqual, CRAXDRT.CRLinkLookUpType.crLookupParallelTables)

                Else
                    sWynik = "<b><r>BŁĄD:</r></b> Nie udało się dodać tabeli ksef_NumerKSeF lub nie znaleziono odpowienich pól."
                    GoTo Koniec
                End If

                'Podłączenie tabeli ksef_doNumerKSeF_RALSAZA dla drukowania numerów dok.podstawowego dla korekty
                If iTypPliku = 107 Then
                    ' For type 107 the corrected document's number is joined through
                    ' dok_DoNumerKSeFId to the second copy of the table.
                    If bKorTblFound AndAlso bTabelaOkTo AndAlso crx_tbl_doNumer.TestConnectivity Then
                        CrxR.Database.Links.Add(crx_Tbl_Dokument, crx_tbl_doNumer, crx_fld_DokDoNumer, crx_fld_doNumer, _
                         CRAXDRT.CRLinkJoinType.crJTEqual, CRAXDRT.CRLinkLookUpType.crLookupParallelTables)

                    Else
                        sWynik = "<b><r>BŁĄD:</r></b> Nie udało się dodać tabeli ksef_NumerKSeF dla korygowanego dokumentu lub nie znaleziono odpowienich pól."
                        GoTo Koniec
                    End If
                End If

            End If

            If Not bNumerIst Then
                ' The number is printed when it is present and non-empty. Otherwise
                ' KSeFFormaDokumentowania 2 prints the failure-mode text, 3 prints the offline
                ' text, and any other value prints nothing. Example: with a number present the
                ' output is "Numer KSeF: " followed by it.
                CrxR.FormulaFields.Add("NumerKSeF", "IF (NOT ISNULL ({ksef_NumerKSeF_RALSAZA.ksefnr_NumerKSeF}) AND LENGTH({ksef_NumerKSeF_RALSAZA.ksefnr_NumerKSeF}) > 0) THEN " & Environment.NewLine &
                                       "" & sNumerKSeF & " + {ksef_NumerKSeF_RALSAZA.ksefnr_NumerKSeF}" & Environment.NewLine &
                                       "ELSE IF ({?KSeFFormaDokumentowania} = 2) THEN" & Environment.NewLine &
                                       "" & sNumerKSeFOFF2 & Environment.NewLine &
                                       "ELSE IF ({?KSeFFormaDokumentowania} = 3) THEN" & Environment.NewLine &
                                       "" & sNumerKSeFOFF1 & Environment.NewLine &
                                       "ELSE """"")
            End If

            ' For type 107 an existing DokNaPodstawie formula is rewritten to add the corrected
            ' document's KSeF number after its number and date. If the formula does not exist
            ' nothing is added.
            If ((iTypPliku = 107) And (Not bNumerIst)) Then 'Tylko dla korekty

                For Each crx_fb In CrxR.FormulaFields
                    If crx_fb.FormulaFieldName.ToUpper = "DokNaPodstawie".ToUpper Then
                        crx_fb.Text = "StringVar strNaPodstawie;" & NewLine(1) & _
                                      "StringVar strNumerKSeF := """";" & NewLine(1) & _
                                      "if (not isNull({ksef_doNumerKSeF_RALSAZA.ksefnr_NumerKSeF}) and length({ksef_doNumerKSeF_RALSAZA.ksefnr_NumerKSeF}) > 0) then" & NewLine(1) & _
                                      "    strNumerKSeF := "","" + Chr(10) + ""o numerze KSeF: "" + {ksef_doNumerKSeF_RALSAZA.ksefnr_NumerKSeF}" & NewLine(1) & _
                                      "else" & NewLine(1) & _
                                      "    strNumerKSeF := """";" & NewLine(1) & NewLine(1) & _
                                      "if (Length({Naglowek.dok_DoDokNrPelny}) > 0) then" & NewLine(1) & _
                                      "        strNaPodstawie:= ""do dokumentu "" + {Naglowek.dok_DoDokNrPelny} + "" z dnia "" + CStr({Naglowek.dok_DoDokDataWyst}) + strNumerKSeF" & NewLine(1) & _
                                      "      else strNaPodstawie:="""";" & NewLine(1) & _
                                      "if ({Naglowek.dok_RodzajOperacjiVat} = 3) then" & NewLine(1) & _
                                      "(" & NewLine(1) & _
                                      "    if Len(strNaPodstawie) > 0 then" & NewLine(1) & _
                                      "      strNaPodstawie:=strNaPodstawie+Chr(10);" & NewLine(1) & _
                                      "    strNaPodstawie:=strNaPodstawie + ""VAT: Faktura WE uproszczona na mocy art. 135-138 ustawy o ptu"";" & NewLine(1) & _
                                      ")  else" & NewLine(1) & _
                                      "strNaPodstawie;"
                        Exit For
                    End If
                Next
            End If

            Dim bZnalezionaSekcjaNumerKSeF As Boolean = False
            Dim iZnalezionaSekcjaAdresKor As Integer = 0

            ' Looks in the RH area for an existing SecNumerKSeF section and for the position of
            ' SecAdresKoresp, which serves as the insert index for a new one.
            For iZliczanieSekcji As Integer = 1 To CrxR.Areas.Item("RH").Sections.Count
                crx_Sec = CrxR.Areas.Item("RH").Sections.Item(iZliczanieSekcji)
                If crx_Sec.Name = "SecNumerKSeF" Then
                    bZnalezionaSekcjaNumerKSeF = True
                    Dim crx_Fld As CRAXDRT.FieldObject = crx_Sec.ReportObjects.Item(1)
                End If
                If crx_Sec.Name = "SecAdresKoresp" Then
                    iZnalezionaSekcjaAdresKor = iZliczanieSekcji
                End If
            Next

            If Not bZnalezionaSekcjaNumerKSeF Then
                Dim Crx_Field As CRAXDRT.FieldObject
                ' With SecAdresKoresp present the new section is added at its index, otherwise it
                ' is appended at the end of the RH area.
                If iZnalezionaSekcjaAdresKor > 0 Then
                    crx_Sec = CrxR.Areas.Item("RH").Sections.Add(iZnalezionaSekcjaAdresKor)
                Else
                    crx_Sec = CrxR.Areas.Item("RH").Sections.Add()
                End If
                crx_Sec.Name = "SecNumerKSeF"
                crx_Sec.KeepTogether = True
                crx_Sec.PrintAtBottomOfPage = False
                crx_Sec.Suppress = False
                ' SuppressIfBlank hides the section when the formula yields an empty string, which
                ' is the case with no number and no offline or failure mode.
                crx_Sec.SuppressIfBlank = True
                crx_Sec.NewPageAfter = False
                crx_Sec.NewPageBefore = False
                crx_Sec.UnderlaySection = False

                ' The field is placed at left 331, top 171 twips and is 10727 wide. The CanGrow =
                ' False set further down overrides the earlier True.
                Crx_Field = crx_Sec.AddFieldObject("{@NumerKSeF}", 331, 171) 'Formula:NumerKSeF
                Crx_Field.Name = "NumerKSeF"
                Crx_Field.HorAlignment = CRAXDRT.CRAlignment.crLeftAlign
                Crx_Field.CanGrow = True
                Crx_Field.TextColor = 0
                Crx_Field.Width = 10727
                Crx_Field.Height = 225
                Crx_Field.Font.Name = "Arial"
                Crx_Field.Font.Charset = 238
                Crx_Field.Font.Size = 10
                Crx_Field.Font.Bold = False

                Crx_Field.CanGrow = False
                Crx_Field.HasDropShadow = False

                crx_Sec.Height = 396

            End If

        Catch e As Exception
            sWynik = "<b><r>BŁĄD</r></b> dodania pola Numer KSeF. Opis błędu: " & e.Message
        End Try
' Shared exit for the link failures. sWynik holds the error set just before the jump.
Koniec:
        Return sWynik
    End Function
    ''' <summary>
    ''' Ensures a report parameter exists, comparing names without regard to case. A new Boolean
    ''' parameter gets default False, and a new number parameter gets default 0, a range of 0 to 3
    ''' and a null allowance. Other types are added without a default. Returns True when the
    ''' parameter was found or added, and False only when Crystal threw.
    ''' </summary>
    Private Function CrxAddKSEFParametr(ByRef CrxMainRaport As CRAXDRT.Report, sParametrNazwa As String, crRodzajPola As CRAXDRT.CRFieldValueType) As Boolean
        Dim crxPF As CRAXDRT.ParameterFieldDefinition
        Dim crx_ParamF As CRAXDRT.ParameterFieldDefinition
        Dim bZnaleziono As Boolean = False
        Dim bOut As Boolean = True

        Try
            For Each crx_ParamF In CrxMainRaport.ParameterFields
                If crx_ParamF.ParameterFieldName.ToUpper = sParametrNazwa.ToUpper Then
                    bZnaleziono = True
                    Exit For
                Else
                    ' Wrappers of non-matching parameters are released as the loop moves on, and
                    ' the matching one is left alone.
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(crx_ParamF)
                End If
            Next

            If Not bZnaleziono Then
                crxPF = CrxMainRaport.ParameterFields.Add(sParametrNazwa, crRodzajPola)

                If crRodzajPola = CRAXDRT.CRFieldValueType.crBooleanField Then
                    crxPF.SetDefaultValue(False, crRodzajPola)
                ElseIf crRodzajPola = CRAXDRT.CRFieldValueType.crNumberField Then
                    crxPF.SetDefaultValue(0, crRodzajPola)
                    ' The 0 to 3 range covers the values the KSeF formulas compare against, for
                    ' example variants 1 to 3 and documentation forms 2 and 3.
                    crxPF.EnableRangeLimit = True
                    crxPF.EnableNullValue = True
                    crxPF.MinimumValue = 0
                    crxPF.MaximumValue = 3
                End If
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(crxPF)
            End If
        Catch ex As Exception
            bOut = False
        End Try

        Return bOut
    End Function


    ''' <summary>
    ''' Imports one KSeF QR subreport into the report footer and links it to the document. The
    ''' subreport is found by the file's base name, compared case-insensitively. An existing copy is
    ''' kept, with "" returned and nothing changed, unless bImportPonownyQR is set; then it is
    ''' deleted and the new import goes into the same section. Returns "" on success or an error
    ''' text.
    ''' </summary>
    Private Function CrxAddSubRepKSEF(ByRef CrxMainRaport As CRAXDRT.Report, sSubRepNameFl As String, iKsefWariant As Integer, iIdJezyka As Integer, bMalyQr As Boolean, bImportPonownyQR As Boolean) As String
        Dim sWynik As String = ""
        Dim iZnalezionaSekcjaAdresKor As Integer = -1
        Dim crx_Obj As CRAXDRT.IReportObject
        Dim crx_Sec As CRAXDRT.Section
        Dim crx_MainSec As CRAXDRT.Sections
        Dim crx_SubR As CRAXDRT.SubreportObject = Nothing
        Dim crx_Txt As CRAXDRT.TextObject

        Try
            ' A missing subreport file is returned as a plain message, and being non-empty it
            ' stops the KSeF chain.
            If Not IO.File.Exists(sSubRepNameFl) Then
                Return "Plik podraportu KSeF nie istnieje: " & sSubRepNameFl
            End If

            For iZliczanieSekcji As Integer = 1 To CrxMainRaport.Areas.Item("RF").Sections.Count
                crx_Sec = CrxMainRaport.Areas.Item("RF").Sections.Item(iZliczanieSekcji)

                For iZliczanieObiektu As Integer = 1 To crx_Sec.ReportObjects.Count
                    crx_Obj = crx_Sec.ReportObjects.Item(iZliczanieObiektu)

                    If crx_Obj.Kind = CRAXDRT.CRObjectKind.crSubreportObject Then
                        crx_SubR = crx_Sec.ReportObjects.Item(iZliczanieObiektu)
                        ' Example: for ...\KSeFSectionV2.rpt a subreport named "ksefsectionv2"
                        ' matches.
                        If crx_SubR.SubreportName.ToUpper = IO.Path.GetFileNameWithoutExtension(sSubRepNameFl).ToUpper Then
                            If bImportPonownyQR Then
                                iZnalezionaSekcjaAdresKor = iZliczanieSekcji
                                ' The old subreport is deleted and its section index remembered,
                                ' so the new import reuses that section with its existing suppress
                                ' settings rewritten below.
                                crx_Sec.DeleteObject(iZliczanieObiektu)
                            Else
                                Return ""
                            End If
                            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(crx_SubR)
                            Exit For
                        End If
                        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(crx_SubR)
                    End If
                    System.Runtime.InteropServices.Marshal.FinalReleaseComObject(crx_Obj)
                Next
                System.Runtime.InteropServices.Marshal.FinalReleaseComObject(crx_Sec)
                ' Stops scanning sections once a subreport has been removed for re-import.
                If iZnalezionaSekcjaAdresKor > 0 Then Exit For


            Next

            If iZnalezionaSekcjaAdresKor > 0 Then
                crx_Sec = CrxMainRaport.Areas.Item("RF").Sections(iZnalezionaSekcjaAdresKor)
            Else
                ' A new section is appended to the RF area and named after the file, the same name
                ' the search above looks for.
                crx_Sec = CrxMainRaport.Areas.Item("RF").Sections.Add()
                crx_Sec.Name = IO.Path.GetFileNameWithoutExtension(sSubRepNameFl) 'Format zgodny z programem CynoZa
                crx_Sec.KeepTogether = True
                ' PrintAtBottomOfPage puts the QR block at the foot of the page rather than right
                ' after the last detail.
                crx_Sec.PrintAtBottomOfPage = True
                crx_Sec.Suppress = False
                crx_Sec.SuppressIfBlank = False
                crx_Sec.NewPageAfter = False
                crx_Sec.NewPageBefore = False
                crx_Sec.UnderlaySection = False
            End If

            ' The subreport is placed at left 291, top 80 twips. Height 308 is a starting size,
            ' since CanGrow lets it expand.
            crx_SubR = crx_Sec.ImportSubreport(sSubRepNameFl, 291, 80)
            crx_SubR.CanGrow = True
            crx_SubR.CloseAtPageBreak = True
            crx_SubR.Height = 308
            crx_SubR.Width = 10709
            crx_SubR.Suppress = False

            ' The small-QR option draws no border on any side, and otherwise a single black line
            ' is drawn on all four sides.
            If bMalyQr Then
                crx_SubR.LeftLineStyle = CRAXDRT.CRLineStyle.crLSNoLine
                crx_SubR.RightLineStyle = CRAXDRT.CRLineStyle.crLSNoLine
                crx_SubR.BottomLineStyle = CRAXDRT.CRLineStyle.crLSNoLine
                crx_SubR.TopLineStyle = CRAXDRT.CRLineStyle.crLSNoLine
            Else
                crx_SubR.LeftLineStyle = CRAXDRT.CRLineStyle.crLSSingleLine
                crx_SubR.RightLineStyle = CRAXDRT.CRLineStyle.crLSSingleLine
                crx_SubR.BottomLineStyle = CRAXDRT.CRLineStyle.crLSSingleLine
                crx_SubR.TopLineStyle = CRAXDRT.CRLineStyle.crLSSingleLine
            End If

            crx_SubR.BorderColor = 0
            crx_SubR.KeepTogether = True

            ' Example: variant 2 gives "{?KSeFVariant}<>2", so the section prints only when the
            ' parameter equals 2. With all three sections present, at most one prints for a given
            ' parameter value.
            crx_Sec.ConditionFormula("Suppress") = "{?KSeFVariant}<>" & iKsefWariant.ToString
            ' Setting the height to MinimumHeight shrinks the section to the space its objects
            ' need.
            crx_Sec.Height = crx_Sec.MinimumHeight

            Dim iTableNaglIndex As Integer
            Dim crx_Tbl_Naglowek As CRAXDRT.DatabaseTable
            Dim crx_TblNaglowek_Id As CRAXDRT.DatabaseFieldDefinition
            ' The link below joins the main report's Naglowek.dok_id to the subreport's
            ' wy_NumerKSeF.wydk_DokId, so the subreport shows data for the current document only.
            iTableNaglIndex = GetTableByName(CrxMainRaport, "Naglowek")
            crx_Tbl_Naglowek = CrxMainRaport.Database.Tables.Item(iTableNaglIndex)
            crx_TblNaglowek_Id = crx_Tbl_Naglowek.Fields.Item(GetFieldByName(crx_Tbl_Naglowek, "dok_id"))

            Dim crx_SubrMain As CRAXDRT.Report = crx_SubR.OpenSubreport()


            Dim crx_DoKsefTableKOR As CRAXDRT.DatabaseTable
            Dim crx_DoKsefdokField As CRAXDRT.DatabaseFieldDefinition

            crx_DoKsefTableKOR = crx_SubrMain.Database.Tables.Item(GetTableByName(crx_SubrMain, "wy_NumerKSeF"))
            crx_DoKsefdokField = crx_DoKsefTableKOR.Fields.Item(GetFieldByName(crx_DoKsefTableKOR, "wydk_DokId"))

            ' All subreport parameters are deleted, last index first so that the remaining indices
            ' stay valid. The record selection formula is cleared on every pass so that it no
            ' longer refers to a parameter being deleted.
            For i As Integer = crx_SubrMain.ParameterFields.Count To 1 Step -1
                crx_SubrMain.RecordSelectionFormula = ""
                crx_SubrMain.ParameterFields.Delete(i)
            Next

            crx_SubR.Links.Add(crx_TblNaglowek_Id, crx_DoKsefdokField)

            crx_MainSec = crx_SubrMain.Areas("RH").Sections
            ' Every RH section of the subreport except the first is deleted, from the end so that
            ' earlier indices stay valid.
            For iWSekdKS As Integer = crx_MainSec.Count To 1 Step -1
                If iWSekdKS > 1 Then
                    crx_MainSec.Delete(iWSekdKS)
                End If
            Next
            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(crx_MainSec)
            crx_MainSec = crx_SubrMain.Areas("RF").Sections
            ' The same trimming for the RF area. The single remaining RF section is the one whose
            ' texts are translated below.
            For iWSekdKS As Integer = crx_MainSec.Count To 1 Step -1
                If iWSekdKS > 1 Then
                    crx_MainSec.Delete(iWSekdKS)
                End If
            Next

            ' Language 7 (German) and 9 (English) get their texts replaced by matching the
            ' trimmed, upper-cased Polish text exactly. Any text not listed stays Polish.
            If iIdJezyka = 7 Or iIdJezyka = 9 Then
                If crx_MainSec.Count > 0 Then
                    For iTextFD As Integer = 1 To crx_MainSec.Item(1).ReportObjects.Count
                        crx_Obj = crx_MainSec.Item(1).ReportObjects.Item(iTextFD)
                        If crx_Obj.Kind = CRAXDRT.CRObjectKind.crTextObject Then
                            crx_Txt = crx_Obj
                            If iIdJezyka = 7 Then
                                Select Case crx_Txt.Text.ToUpper.Trim

                                    Case "FAKTURA ZAREJESTROWANA W KRAJOWYM SYSTEMIE E-FAKTUR"
                                        crx_Txt.SetText("Im KSeF registrierte Rechnung")
                                        ' The German texts also set Charset to 0 for those text
                                        ' objects, while the English branch leaves the charset as
                                        ' it was.
                                        crx_Txt.Font.Charset = 0
                                    Case "SPRAWDŹ, CZY TWOJA FAKTURA ZNAJDUJE SIĘ W KSEF"
                                        crx_Txt.SetText("Prüfen Sie, ob Ihre Rechnung im KSeF vorliegt")
                                        crx_Txt.Font.Charset = 0
                                    Case "SPRAWDŹ DOKUMENT W SYSTEMIE", "SPRAWDŹ DOKUMENT:", "SPRAWDŹ DOKUMENT"
                                        crx_Txt.SetText("Dokument verifizieren")
                                        crx_Txt.Font.Charset = 0
                                    Case "CERTYFIKAT"
                                        crx_Txt.SetText("ZERTIFIKAT")
                                        crx_Txt.Font.Charset = 0
                                    Case "DOKUMENT WYSTAWIONY OFFLINE:"
                                        crx_Txt.SetText("Im Offline-Modus ausgestellt")
                                        crx_Txt.Font.Charset = 0
                                    Case "SPRAWDŹ SPRZEDAWCĘ:"
                                        crx_Txt.SetText("Verkäufer verifizieren")
                                        crx_Txt.Font.Charset = 0
                                End Select
                            End If

                            If iIdJezyka = 9 Then
                                Select Case crx_Txt.Text.ToUpper.Trim
                                    Case "FAKTURA ZAREJESTROWANA W KRAJOWYM SYSTEMIE E-FAKTUR"
                                        crx_Txt.SetText("Invoice registered in KSeF")
                                    Case "SPRAWDŹ, CZY TWOJA FAKTURA ZNAJDUJE SIĘ W KSEF"
                                        crx_Txt.SetText("Check if your invoice is in the KSeF")
                                    Case "SPRAWDŹ DOKUMENT W SYSTEMIE", "SPRAWDŹ DOKUMENT:", "SPRAWDŹ DOKUMENT"
                                        crx_Txt.SetText("Verify the document")
                                    Case "CERTYFIKAT"
                                        crx_Txt.SetText("CERTIFICATE")
                                    Case "DOKUMENT WYSTAWIONY OFFLINE:"
                                        crx_Txt.SetText("Issued in offline mode")
                                    Case "SPRAWDŹ SPRZEDAWCĘ:"
                                        crx_Txt.SetText("Verify the seller")
                                End Select
                            End If
                            System.Runtime.InteropServices.Marshal.FinalReleaseComObject(crx_Txt)

                        End If
                        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(crx_Obj)
                    Next
                End If
            End If

            ' The COM wrappers obtained in this method are released explicitly, each only when it
            ' is still set.
            If crx_MainSec IsNot Nothing Then : System.Runtime.InteropServices.Marshal.FinalReleaseComObject(crx_MainSec) : crx_MainSec = Nothing : End If
            If crx_Tbl_Naglowek IsNot Nothing Then : System.Runtime.InteropServices.Marshal.FinalReleaseComObject(crx_Tbl_Naglowek) : crx_Tbl_Naglowek = Nothing : End If
            If crx_DoKsefTableKOR IsNot Nothing Then : System.Runtime.InteropServices.Marshal.FinalReleaseComObject(crx_DoKsefTableKOR) : crx_DoKsefTableKOR = Nothing : End If
            If crx_TblNaglowek_Id IsNot Nothing Then : System.Runtime.InteropServices.Marshal.FinalReleaseComObject(crx_TblNaglowek_Id) : crx_TblNaglowek_Id = Nothing : End If
            If crx_DoKsefdokField IsNot Nothing Then : System.Runtime.InteropServices.Marshal.FinalReleaseComObject(crx_DoKsefdokField) : crx_DoKsefdokField = Nothing : End If
            If crx_SubrMain IsNot Nothing Then : System.Runtime.InteropServices.Marshal.FinalReleaseComObject(crx_SubrMain) : crx_SubrMain = Nothing : End If
            If crx_SubR IsNot Nothing Then : System.Runtime.InteropServices.Marshal.FinalReleaseComObject(crx_SubR) : crx_SubR = Nothing : End If

        Catch ex As Exception
            sWynik = "<b><r>BŁĄD</r></b> dodania podraportu KSeF: " & IO.Path.GetFileNameWithoutExtension(sSubRepNameFl) & " Opis błędu: " & ex.Message
        End Try

        Return sWynik
    End Function

    ''' <summary>
    ''' Removes what CrxDorobJPK_VAT adds: the JPK_VAT section and its parameters, the
    ''' JpkVatZnacznik formula, the selection-formula clause and the dok_OznaczeniaJpkVatGT table,
    ''' then the per-item GTU field, the formula and the TowarDoGTU table. Each stage is guarded
    ''' separately, and most stop at their first exception. Returns an error when nothing at all was
    ''' found to remove.
    ''' </summary>
    Private Function CrxUsunJPK_VAT(ByRef CrxR As CRAXDRT.Report, pdmWersjaGT As Integer) As String
        Dim sWynik As String = ""
        Dim crx_form As CRAXDRT.FormulaFieldDefinition
        Dim crx_Sec As CRAXDRT.Sections
        Dim crx_SekcjaPaska As CRAXDRT.Section
        Dim crx_txtNaz As CRAXDRT.TextObject
        Dim crx_fldPoz As CRAXDRT.FieldObject
        Dim bIsObszarMS As Boolean
        Dim bIsObszarMSSekcjaTest As Boolean
        Dim bIsObszarMSSekcja As Boolean
        Dim bIsFormula As Boolean
        Dim bIsTable As Boolean
        Dim bZmodyfikowano As Boolean = False
        Dim i2 As Integer

        ' pdmWersjaGT is only used as this gate, and values below 6300 are refused.
        If pdmWersjaGT < 6300 Then
            Return "Zbyt stara wersja bazy danych wymagazna 1.63 lub nowsza."
        End If

        Try
            crx_SekcjaPaska = Nothing
            crx_form = Nothing
            bIsObszarMSSekcja = False

            crx_Sec = CrxR.Areas("RF").Sections
            For Each test As CRAXDRT.Section In crx_Sec
                If test.Name = "SecMechanizmJPKVAT" Then
                    bIsObszarMSSekcja = True
                    Exit For
                End If
            Next

            ' Sections.Delete is called with the section name.
            If bIsObszarMSSekcja Then
                bZmodyfikowano = True
                crx_Sec.Delete("SecMechanizmJPKVAT")
            End If
            ' The section's parameters go too, or CrxDorobJPK_VAT finds them and adds nothing.
            For i2 = CrxR.ParameterFields.Count To 1 Step -1
                ' Both parameter names belong to the parameter-based variant of the JPK section.
                If CrxR.ParameterFields.Item(i2).ParameterFieldName = "DrukujJPKVAT" OrElse CrxR.ParameterFields.Item(i2).ParameterFieldName = "OznaczeniaJPKVAT" Then
                    bZmodyfikowano = True
                    CrxR.ParameterFields.Delete(i2)
                End If
            Next
        Catch ex As Exception
            Return "Błąd sprawdzania istnienia sekcji JPK_VAT. Opis błędu: " & ex.Message
        End Try

        Try ' - Jeżeli już istnieje to otwiezamy raport

            bIsFormula = False
            ' JpkVatZnacznik belongs to the table-based variant, and it is deleted by name when
            ' present.
            For Each crx_form In CrxR.FormulaFields
                If crx_form.FormulaFieldName = "JpkVatZnacznik" Then
                    bIsFormula = True
                    Exit For
                End If
            Next

            If bIsFormula Then
                bZmodyfikowano = True
                CrxR.FormulaFields.Delete("JpkVatZnacznik")
            End If
        Catch e As Exception
            Return "<b><r>BŁĄD</r></b> kasowania formuły drukowania GTU dla dokumentu. Opis błędu: " & e.Message
        End Try

        Try ' - usunieci tabeli JPK_VAT

            bIsTable = False
            ' Exit For leaves i2 at the matching table's index, and the Delete further down relies
            ' on that value.
            For i2 = 1 To CrxR.Database.Tables.Count
                If CrxR.Database.Tables.Item(i2).Name.Contains("dok_OznaczeniaJpkVatGT") Then
                    bIsTable = True
                    Exit For
                End If
            Next

            'Usuwanie warunków na dokumentach po dodanej tabeli
            If CrxR.RecordSelectionFormula.Contains("{dok_OznaczeniaJpkVatGT.doj_IdObiektu}=1") Then
                If CrxR.RecordSelectionFormula.Contains(" AND (ISNULL ({dok_OznaczeniaJpkVatGT.doj_IdObiektu}) OR {dok_OznaczeniaJpkVatGT.doj_IdObiektu}=1)") Then
                    bZmodyfikowano = True
                    CrxR.RecordSelectionFormula = CrxR.RecordSelectionFormula.Replace(" AND (ISNULL ({dok_OznaczeniaJpkVatGT.doj_IdObiektu}) OR {dok_OznaczeniaJpkVatGT.doj_IdObiektu}=1)", "")
                ElseIf CrxR.RecordSelectionFormula.Contains("(ISNULL ({dok_OznaczeniaJpkVatGT.doj_IdObiektu}) OR {dok_OznaczeniaJpkVatGT.doj_IdObiektu}=1)") Then
                    bZmodyfikowano = True
                    CrxR.RecordSelectionFormula = CrxR.RecordSelectionFormula.Replace("(ISNULL ({dok_OznaczeniaJpkVatGT.doj_IdObiektu}) OR {dok_OznaczeniaJpkVatGT.doj_IdObiektu}=1)", "")
                ElseIf CrxR.RecordSelectionFormula.Contains(" AND {dok_OznaczeniaJpkVatGT.doj_IdObiektu}=1") Then
                    bZmodyfikowano = True
                    CrxR.RecordSelectionFormula = CrxR.RecordSelectionFormula.Replace(" AND {dok_OznaczeniaJpkVatGT.doj_IdObiektu}=1", "")
                ElseIf CrxR.RecordSelectionFormula.Contains("{dok_OznaczeniaJpkVatGT.doj_IdObiektu}=1") Then
                    bZmodyfikowano = True
                    CrxR.RecordSelectionFormula = CrxR.RecordSelectionFormula.Replace("{dok_OznaczeniaJpkVatGT.doj_IdObiektu}=1", "")
                End If

            End If

            If bIsTable Then
                bZmodyfikowano = True
                CrxR.Database.Tables.Delete(i2)
            End If
        Catch e As Exception
            Return "<b><r>BŁĄD</r></b> kasowania tabeli JPK_VAT. Opis błędu: " & e.Message
        End Try

        '****************Drukowanie GTU
        'Sprawdzanie, czy jest formuła na kodzie
        Dim sformulaPozycjaGTU As String = ""
        Try
            bIsFormula = False
            For Each crx_form In CrxR.FormulaFields
                ' The text of the GTU formula shows which item column was used when it was added,
                ' and that decides the object names searched for below.
                If crx_form.FormulaFieldName = "NazSymPkwiuZGTU" Then
                    sformulaPozycjaGTU = crx_form.Text
                    bIsFormula = True
                    Exit For
                End If
            Next
        Catch e As Exception
            Return "<b><r>BŁĄD</r></b> znalezienia formuły Pozycji drukowania GTU. Opis błędu: " & e.Message
        End Try

        Dim sObiektReplacePkwiu As String = ""
        Dim sObiektReplaceNazwa As String = ""
        ' The field/header name pairs match the three column choices in CrxDorobJPK_VAT. If the
        ' formula is missing or references none of them, both names stay empty and no object
        ' matches.
        If sformulaPozycjaGTU.Contains("Obroty.ob_TowPkwiu") Then
            sObiektReplacePkwiu = "z1Pkwiuf1"
            sObiektReplaceNazwa = "n1Pkwiut1"
        ElseIf sformulaPozycjaGTU.Contains("Obroty.ob_TowSymbol") Then
            sObiektReplacePkwiu = "z1SymbolTowaruf1"
            sObiektReplaceNazwa = "n1SymbolTowarut1"
        ElseIf sformulaPozycjaGTU.Contains("Obroty.ob_TowNazwa") Then
            sObiektReplacePkwiu = "z1NazwaLubOpisf1"
            sObiektReplaceNazwa = "n1NazwaLubOpist1"
        End If

        Try

            bIsObszarMS = False : bIsObszarMSSekcjaTest = False
            crx_fldPoz = Nothing
            crx_txtNaz = Nothing : crx_SekcjaPaska = Nothing
            crx_Sec = Nothing

            For Each craa As CRAXDRT.Area In CrxR.Areas
                ' The item section is recognised as the first section, in detail or group areas,
                ' with more than 30 objects. After Exit For, crx_SekcjaPaska keeps that section.
                If craa.Kind = CRAXDRT.CRAreaKind.crDetail OrElse craa.Kind = CRAXDRT.CRAreaKind.crGroupHeader OrElse craa.Kind = CRAXDRT.CRAreaKind.crGroupFooter Then
                    For Each crx_SekcjaPaska In craa.Sections
                        If crx_SekcjaPaska.ReportObjects.Count > 30 Then
                            bIsObszarMSSekcjaTest = True
                            Exit For
                        End If
                    Next
                    If bIsObszarMSSekcjaTest Then Exit For
                End If
            Next

            crx_Sec = CrxR.Areas("PH").Sections
            For Each test As CRAXDRT.Section In crx_Sec
                ' Presence of the page-header section n1Xt1Xf1Xl1X is the second layout check, but
                ' the header text itself is looked for in the first page-header section.
                If test.Name = "n1Xt1Xf1Xl1X" Then
                    bIsObszarMS = True
                    Exit For
                End If
            Next

            bIsTable = False
            If bIsObszarMSSekcjaTest Then
                If bIsObszarMS AndAlso crx_SekcjaPaska IsNot Nothing Then
                    For Each crx_obiekt As CRAXDRT.IReportObject In crx_SekcjaPaska.ReportObjects
                        If crx_obiekt.Name = sObiektReplacePkwiu AndAlso crx_obiekt.Kind = CRAXDRT.CRObjectKind.crFieldObject Then
                            crx_fldPoz = crx_obiekt
                        End If
                        If crx_obiekt.Name = "z1PozycjaZGTUf1" AndAlso crx_obiekt.Kind = CRAXDRT.CRObjectKind.crFieldObject Then
                            bIsTable = True
                        End If
                    Next

                    For Each crx_obiekt As CRAXDRT.IReportObject In crx_Sec(1).ReportObjects
                        If crx_obiekt.Name = sObiektReplaceNazwa AndAlso crx_obiekt.Kind = CRAXDRT.CRObjectKind.crTextObject Then
                            crx_txtNaz = crx_obiekt
                        End If
                    Next
                End If
            End If


            If crx_fldPoz IsNot Nothing Then
                If bIsTable Then
                    ' The added GTU field is removed and the original column field's suppress
                    ' condition cleared, so that field prints for every seller again.
                    crx_SekcjaPaska.DeleteObject("z1PozycjaZGTUf1")
                    crx_fldPoz.ConditionFormula("Suppress") = ""
                    bZmodyfikowano = True
                End If
            End If

            If crx_txtNaz IsNot Nothing AndAlso Not String.IsNullOrEmpty(crx_txtNaz.Text) Then
                ' Removes the " / Kod GTU" suffix that CrxDorobJPK_VAT appends to the column
                ' heading.
                crx_txtNaz.SetText(crx_txtNaz.Text.Replace(" / Kod GTU", ""))
            End If

            If bIsFormula Then
                bZmodyfikowano = True
                CrxR.FormulaFields.Delete("NazSymPkwiuZGTU")
            End If

        Catch e As Exception
            Return "<b><r>BŁĄD</r></b> kasowania obiektu i formuły pozycji dokumentu z GTU. Opis błędu: " & e.Message
        End Try

        Try ' - usunieci tabeli Towary

            bIsTable = False

            For i2 = 1 To CrxR.Database.Tables.Count
                ' The alias match uses Contains, and Exit For leaves i2 at the first matching
                ' table for the Delete.
                If CrxR.Database.Tables.Item(i2).Name.Contains("TowarDoGTU") Then
                    bIsTable = True
                    Exit For
                End If
            Next

            If bIsTable Then
                bZmodyfikowano = True
                CrxR.Database.Tables.Delete(i2)
            End If
        Catch e As Exception
            ' Unlike the earlier stages, a failure here is stored rather than returned, so the
            ' "nothing to remove" check below is skipped.
            sWynik = "<b><r>BŁĄD</r></b> kasowania tabeli Towarów do GTU. Opis błędu: " & e.Message
        End Try

        ' Reaching this point with no change means the template had no JPK/GTU additions, and that
        ' is reported as an error so the unchanged report is not saved.
        If String.IsNullOrEmpty(sWynik) AndAlso (Not bZmodyfikowano) Then
            sWynik = "<b><r>BŁĄD:</r></b> Wzorzec nie posiadał zainstalowanych dodatków do drukowania GTU"
        End If

        Return sWynik
    End Function

    ''' <summary>
    ''' Adds JPK_VAT markings to a template in up to two independent parts. With the summary option,
    ''' versions below 6400 get a formula section built from the linked dok_OznaczeniaJpkVat table,
    ''' and 6400 and above get a section driven by two report parameters. With the item option, a
    ''' GTU code field is placed over a chosen item column for the seller whose NIP equals adrNIP.
    ''' Each part returns early with an error or info text, and any such text stops the save in
    ''' crx_PrzerobWzorce.
    ''' </summary>
    Private Function CrxDorobJPK_VAT(ByRef CrxR As CRAXDRT.Report, ConnString As String, DBName As String, pdmWersjaGT As Integer, adrNIP As String, bch_CRX_JPKVAT_Podsumowanie As Boolean, bch_CRX_JPKVAT_towary As Boolean, icmbM_crx_jpk_WybraneId As Integer) As String
        Dim sWynik As String = ""

        Dim crx_form As CRAXDRT.FormulaFieldDefinition
        Dim crx_Sec As CRAXDRT.Sections
        Dim crx_SekcjaPaska As CRAXDRT.Section
        Dim crx_fldSymb, crx_fldJPKField As CRAXDRT.FieldObject
        Dim cn, sPoleZGTUOrig, sPoleZGTUTest, opisGTU As String
        Dim nazwaPoleJPK As String = ""
        Dim codePoleJPK As String = ""

        Dim bIsFormula As Boolean
        Dim bIsTable As Boolean
        Dim bIsTable2 As Boolean = False
        Dim bIsObszarMS As Boolean
        Dim bIsObszarMSSekcjaTest As Boolean

        ' Versions below 6300 are refused before anything is changed.
        If pdmWersjaGT < 6300 Then
            Return "<b><r>BŁĄD:</r></b> Zbyt stara wersja bazy danych wymagazna 1.63 lub nowsza."
        End If


        Dim crP_RH As CRAXDRT.ParameterFieldDefinition

        If bch_CRX_JPKVAT_Podsumowanie Then
            ' From 6300 up to but not including 6400, the markings come from a linked table. Both
            ' branches below are exclusive by version.
            If pdmWersjaGT < 6400 Then
                Try
                    crx_Sec = CrxR.Areas("RF").Sections
                    For Each sekc As CRAXDRT.Section In crx_Sec
                        If sekc.Name = "SecMechanizmJPKVAT" Then
                            Return "Wzorzec posiada obsługę znaczników JPK_VAT"
                        End If
                    Next
                Catch ex As Exception
                    Return "<b><r>BŁĄD</r></b> sprawdzania istnienia sekcji JPK_VAT. Opis błędu: " & ex.Message
                End Try
                Try
                    'Dorabianie tabeli i pola "JpkVatZnacznik"

                    If ConnString.Length > 0 Then
                        ' The connection string passed in is discarded. The logon is built from
                        ' the class fields instead, the same way as the other helpers.
                        ConnString = ""
                    End If

                    cn = "Provider=SQLOLEDB.1;" & If(lbWinAuth, "Integrated Security=SSPI;Persist Security Info=False", "") & ";Initial Catalog=""" & DBName & """;Data Source=" & lsSqlSrv & ";Use Procedure for Prepare=1;Auto Translate=True;Packet Size=4096;Workstation ID=GETITCYNOZA;Use Encryption for Data=False;TrustServerCertificate=True"
                    CrxR.Application.LogOnServerEx("pdsoledb.dll", lsSqlSrv, DBName, lsSqlLoign, If(String.IsNullOrEmpty(lsSqlPassWd.Trim), Nothing, lsSqlPassWd), "OLE DB", cn)
                    CrxR.Database.Tables.Add("dok_OznaczeniaJpkVat", "", cn, CRAXDRT.CRDatabaseType.crStandardDatabase, "pdsoledb.dll", lsSqlSrv, "OLE DB", DBName, lsSqlLoign, lsSqlPassWd)

                    Dim bToFound As Boolean = False
                    Dim bNagFound As Boolean = False

                    Dim crx_tabNag, crx_tabTo As CRAXDRT.DatabaseTable
                    Dim crx_TabelaNagId, crx_tabToId As CRAXDRT.DatabaseFieldDefinition

                    crx_TabelaNagId = Nothing
                    crx_tabToId = Nothing
                    crx_tabNag = Nothing
                    crx_tabTo = Nothing

                    ' The search runs from the last table backwards, so the copy just added is
                    ' found first, even if an older table with a similar name exists.
                    For i As Integer = CrxR.Database.Tables.Count To 1 Step -1
                        crx_tabTo = CrxR.Database.Tables.Item(i)

                        If crx_tabTo.Name.Contains("dok_OznaczeniaJpkVat") Then
                            crx_tabTo.Name = "dok_OznaczeniaJpkVatGT"
                            crx_tabToId = crx_tabTo.Fields.GetItemByName("doj_IdDokumentu")
                            bToFound = True
                            Exit For
                        End If
                    Next

                    ' The first table whose alias contains "Naglowek" supplies dok_Id for the
                    ' join.
                    For Each crx_tabNag In CrxR.Database.Tables
                        If Not bNagFound Then
                            If crx_tabNag.Name.Contains("Naglowek") Then
                                crx_TabelaNagId = crx_tabNag.Fields.GetItemByName("dok_Id")
                                bNagFound = True
                                Exit For
                            End If
                        End If
                    Next

                    If bToFound AndAlso bNagFound AndAlso crx_tabTo.TestConnectivity Then
                        CrxR.Database.Links.Add(crx_tabNag, crx_tabTo, crx_TabelaNagId, crx_tabToId, CRAXDRT.CRLinkJoinType.crJTEqual, CRAXDRT.CRLinkLookUpType.crLookupParallelTables)
                        ' The clause keeps documents with no marking row or with doj_IdObiektu 1.
                        ' It is joined with " AND " only when the existing formula has any
                        ' non-whitespace text. Example: an empty formula becomes the clause alone,
                        ' and "{x}=1" becomes "{x}=1 AND (…)". CrxUsunJPK_VAT removes exactly
                        ' these texts.
                        CrxR.RecordSelectionFormula = If(CrxR.RecordSelectionFormula.Replace(vbCr, "").Replace(vbLf, "").Replace(" ", "").Trim.Length > 0, CrxR.RecordSelectionFormula & " AND ", "") & "(ISNULL ({dok_OznaczeniaJpkVatGT.doj_IdObiektu}) OR {dok_OznaczeniaJpkVatGT.doj_IdObiektu}=1)" & NewLine(1)
                    Else
                        Return "<b><r>BŁĄD:</r></b> Nie udało się dodać tabeli JPK_VAT lub nie znaleziono odpowienich pól."
                    End If
                Catch e As Exception
                    Return "<b><r>BŁĄD</r></b> dodania tabeli JPK_VAT. Opis błędu: " & e.Message
                End Try


                Try

                    bIsFormula = False
                    For Each crx_form In CrxR.FormulaFields
                        If crx_form.FormulaFieldName = "JpkVatZnacznik" Then
                            bIsFormula = True
                            Exit For
                        End If
                    Next

                    If Not bIsFormula Then
                        ' The formula appends each active marking with ", " between them and
                        ' finally prefixes "Oznaczenia JPK_VAT: ". Example: SW and GTU3 set gives
                        ' "Oznaczenia JPK_VAT: SW, GTU3". FP is added for documents of type 2 and
                        ' subtype 1, or with fiscal status 1.
                        sPoleZGTUOrig = "stringVar jpk:= """";" & NewLine(1)
                        sPoleZGTUOrig &= "if ({Naglowek.dok_Typ}=2 AND {Naglowek.dok_Podtyp}=1) OR ({Naglowek.dok_StatusFiskal}=1) then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""FP"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_SW}) AND {dok_OznaczeniaJpkVatGT.doj_SW}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""SW"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_EE}) AND {dok_OznaczeniaJpkVatGT.doj_EE}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""EE"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_TP}) AND {dok_OznaczeniaJpkVatGT.doj_TP}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""TP"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_TT_WNT}) AND {dok_OznaczeniaJpkVatGT.doj_TT_WNT}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""TT_WNT"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_TT_D}) AND {dok_OznaczeniaJpkVatGT.doj_TT_D}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""TT_D"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_MR_T}) AND {dok_OznaczeniaJpkVatGT.doj_MR_T}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""MR_T"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_MR_UZ}) AND {dok_OznaczeniaJpkVatGT.doj_MR_UZ}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""MR_UZ"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_I_42}) AND {dok_OznaczeniaJpkVatGT.doj_I_42}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""I_42"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_I_63}) AND {dok_OznaczeniaJpkVatGT.doj_I_63}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""I_63"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_B_SPV}) AND {dok_OznaczeniaJpkVatGT.doj_B_SPV}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""B_SPV"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_B_SPV_DOSTAWA}) AND {dok_OznaczeniaJpkVatGT.doj_B_SPV_DOSTAWA}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""B_SPV_DOSTAWA"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_B_MPV_PROWIZJA}) AND {dok_OznaczeniaJpkVatGT.doj_B_MPV_PROWIZJA}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""B_MPV_PROWIZJA"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_MPP}) AND {dok_OznaczeniaJpkVatGT.doj_MPP}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""MPP"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_GTU1}) AND {dok_OznaczeniaJpkVatGT.doj_GTU1}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""GTU1"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_GTU2}) AND {dok_OznaczeniaJpkVatGT.doj_GTU2}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""GTU2"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_GTU3}) AND {dok_OznaczeniaJpkVatGT.doj_GTU3}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""GTU3"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_GTU4}) AND {dok_OznaczeniaJpkVatGT.doj_GTU4}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""GTU4"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_GTU5}) AND {dok_OznaczeniaJpkVatGT.doj_GTU5}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""GTU5"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_GTU6}) AND {dok_OznaczeniaJpkVatGT.doj_GTU6}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""GTU6"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_GTU7}) AND {dok_OznaczeniaJpkVatGT.doj_GTU7}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""GTU7"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_GTU8}) AND {dok_OznaczeniaJpkVatGT.doj_GTU8}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""GTU8"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_GTU9}) AND {dok_OznaczeniaJpkVatGT.doj_GTU9}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""GTU9"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_GTU10}) AND {dok_OznaczeniaJpkVatGT.doj_GTU10}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""GTU10"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_GTU11}) AND {dok_OznaczeniaJpkVatGT.doj_GTU11}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""GTU11"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_GTU12}) AND {dok_OznaczeniaJpkVatGT.doj_GTU12}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""GTU12"";" & NewLine(1)
                        sPoleZGTUOrig &= "if not ISNULL ({dok_OznaczeniaJpkVatGT.doj_GTU13}) AND {dok_OznaczeniaJpkVatGT.doj_GTU13}=true then jpk:=IIF (LEN (jpk)>0,jpk+"", "","""")+""GTU13"";" & NewLine(1)
                        sPoleZGTUOrig &= "if LEN (jpk)>0 then jpk:=""Oznaczenia JPK_VAT: ""+jpk;" & NewLine(1)
                        sPoleZGTUOrig &= "jpk;" & NewLine(1)
                        crx_form = CrxR.FormulaFields.Add("JpkVatZnacznik", sPoleZGTUOrig)
                    End If

                Catch e As Exception
                    Return "<b><r>BŁĄD/r></b> dodania formuły obliczania JPK_VAT. Opis błędu: " & e.Message
                End Try

                Try
                    ' crx_Sec still holds the RF sections read in the existence check, so the
                    ' section is appended to the report footer.
                    crx_SekcjaPaska = crx_Sec.Add()
                    crx_SekcjaPaska.Name = "SecMechanizmJPKVAT"
                    crx_SekcjaPaska.Height = 200
                    ' The section prints only for the seller's own NIP. The report's pdm_NIP loses
                    ' "NIP:", "PL", hyphens and spaces, and adrNIP loses spaces, hyphens and "PL".
                    ' Example: "PL 123-456-78-90" and "NIP: 1234567890" both reduce to
                    ' "1234567890".
                    crx_SekcjaPaska.ConditionFormula("Suppress") = "iif (Replace (Replace (Replace (Replace ({?pdm_NIP}, ""NIP:"",""""),""PL"",""""),""-"" ,""""),"" "","""")=""" & adrNIP.Replace(" ", "").Replace("-", "").Replace("PL", "") & """,False,True)"
                    crx_SekcjaPaska.SuppressIfBlank = True

                    Dim crxTxtM = crx_SekcjaPaska.AddFieldObject("{@JpkVatZnacznik}", 320, 45)
                    With crxTxtM
                        .Name = "Text4JpkVAT"
                        .HorAlignment = CRAXDRT.CRAlignment.crLeftAlign
                        .CanGrow = True
                        .TextColor = 0
                        .Width = 10694
                        .Height = 225
                        .Font.Name = "Arial"
                        .Font.Charset = 238
                        .Font.Size = 8
                        .Font.Bold = False
                    End With

                Catch exCreate As Exception
                    Return "<b><r>BŁĄD</r></b> dorabiania sekcji JPK_VAT. Opis błędu: " & exCreate.Message
                End Try
            End If

            ' For 6400 and above, the markings come in through report parameters instead of a
            ' linked table.
            If pdmWersjaGT >= 6400 Then

                Try
                    crx_Sec = CrxR.Areas("RH").Sections
                    For Each cext As CRAXDRT.ParameterFieldDefinition In CrxR.ParameterFields
                        If cext.ParameterFieldName = "DrukujJPKVAT" OrElse cext.ParameterFieldName = "OznaczeniaJPKVAT" Then
                            Return "Wzorzec posiada obsługę znaczników JPK_VAT"
                        End If
                    Next
                Catch ex As Exception
                    Return "Błąd sprawdzania istnienia parametru JPK_VAT_GTU. Opis błędu: " & ex.Message
                End Try

                Try
                    crx_Sec = CrxR.Areas("RF").Sections
                    For Each sekc As CRAXDRT.Section In crx_Sec
                        If sekc.Name = "SecMechanizmJPKVAT" Then
                            Return "Wzorzec posiada obsługę znaczników JPK_VAT"
                        End If
                    Next
                Catch ex As Exception
                    Return "<b><r>BŁĄD</r></b> sprawdzania istnienia sekcji JPK_VAT. Opis błędu: " & ex.Message
                End Try

                Try
                    crP_RH = CrxR.ParameterFields.Add("DrukujJPKVAT", CRAXDRT.CRFieldValueType.crBooleanField)
                    ' DrukujJPKVAT defaults to True, and OznaczeniaJPKVAT defaults to "".
                    crP_RH.SetDefaultValue(True, CRAXDRT.CRFieldValueType.crBooleanField)

                    crP_RH = CrxR.ParameterFields.Add("OznaczeniaJPKVAT", CRAXDRT.CRFieldValueType.crStringField)
                    crP_RH.SetDefaultValue("", CRAXDRT.CRFieldValueType.crStringField)

                    crx_SekcjaPaska = crx_Sec.Add()
                    crx_SekcjaPaska.Name = "SecMechanizmJPKVAT"
                    crx_SekcjaPaska.Height = 510
                    crx_SekcjaPaska.Suppress = True
                    ' With the default values the section is still hidden, because it needs
                    ' DrukujJPKVAT true and a non-empty OznaczeniaJPKVAT.
                    crx_SekcjaPaska.ConditionFormula("Suppress") = "not {?DrukujJPKVAT} OR {?OznaczeniaJPKVAT}="""""

                    ' The label sits at left 331 twips, and the parameter value at left 2520 with
                    ' two lines of height (480) next to it.
                    Dim crxTxtM = crx_SekcjaPaska.AddTextObject("Oznaczenia JPK VAT:", 331, 0)
                    With crxTxtM
                        .Name = "Text5"
                        .HorAlignment = CRAXDRT.CRAlignment.crLeftAlign
                        .CanGrow = True
                        .TextColor = 0
                        .Width = 2309
                        .Height = 240
                        .Font.Name = "Arial"
                        .Font.Charset = 238
                        .Font.Size = 10
                        .Font.Bold = True
                    End With

                    Dim crxTxt1M = crx_SekcjaPaska.AddFieldObject("{?OznaczeniaJPKVAT}", 2520, 0)
                    With crxTxt1M
                        .Name = "Field20"
                        .HorAlignment = CRAXDRT.CRAlignment.crDefaultAlign
                        .CanGrow = False
                        .TextColor = 0
                        .Width = 8520
                        .Height = 480
                        .Font.Name = "Arial"
                        .Font.Charset = 238
                        .Font.Size = 10
                        .Font.Bold = False
                    End With
                Catch exCreate As Exception
                    Return "<b><r>BŁĄD</r></b> dorabiania sekcji MPP. Opis błędu: " & exCreate.Message
                End Try
            End If

        End If

        Dim crx_txt As CRAXDRT.TextObject

        sPoleZGTUTest = ""
        nazwaPoleJPK = ""
        codePoleJPK = ""
        opisGTU = ""

        If bch_CRX_JPKVAT_towary Then 'Dodawanie kodu GTU w pozycji

            ' The choice picks the item column the GTU code replaces: 1 PKWiU, 2 symbol, 3 name.
            ' Any other value leaves the names empty, nothing matches and the "fields not found"
            ' error follows.
            Select Case icmbM_crx_jpk_WybraneId
                Case 1
                    sPoleZGTUTest = "z1Pkwiuf1"
                    nazwaPoleJPK = "n1Pkwiut1"
                    codePoleJPK = "{Obroty.ob_TowPkwiu}"
                    opisGTU = "Kod PKWiU/CN"
                Case 2
                    sPoleZGTUTest = "z1SymbolTowaruf1"
                    nazwaPoleJPK = "n1SymbolTowarut1"
                    codePoleJPK = "{Obroty.ob_TowSymbol}"
                    opisGTU = "Symbol Towaru"
                Case 3
                    sPoleZGTUTest = "z1NazwaLubOpisf1"
                    nazwaPoleJPK = "n1NazwaLubOpist1"
                    codePoleJPK = "{Obroty.ob_TowNazwa}"
                    opisGTU = "Nazwa Towaru"
            End Select

            Try

                bIsObszarMS = False : bIsObszarMSSekcjaTest = False
                crx_txt = Nothing
                crx_fldJPKField = Nothing
                crx_fldSymb = Nothing : crx_SekcjaPaska = Nothing
                crx_Sec = Nothing

                ' Same layout detection as in CrxUsunJPK_VAT: the first detail or group section
                ' with more than 30 objects, plus a page-header section named n1Xt1Xf1Xl1X.
                For Each craa As CRAXDRT.Area In CrxR.Areas
                    If craa.Kind = CRAXDRT.CRAreaKind.crDetail OrElse craa.Kind = CRAXDRT.CRAreaKind.crGroupHeader OrElse craa.Kind = CRAXDRT.CRAreaKind.crGroupFooter Then
                        For Each crx_SekcjaPaska In craa.Sections
                            If crx_SekcjaPaska.ReportObjects.Count > 30 Then
                                bIsObszarMSSekcjaTest = True
                                Exit For
                            End If
                        Next
                        If bIsObszarMSSekcjaTest Then Exit For
                    End If
                Next

                crx_Sec = CrxR.Areas("PH").Sections
                For Each test As CRAXDRT.Section In crx_Sec
                    If test.Name = "n1Xt1Xf1Xl1X" Then
                        bIsObszarMS = True
                        Exit For
                    End If
                Next

                bIsTable = False
                If bIsObszarMSSekcjaTest AndAlso bIsObszarMS AndAlso crx_SekcjaPaska IsNot Nothing Then
                    For Each crx_obiekt As CRAXDRT.IReportObject In crx_SekcjaPaska.ReportObjects
                        If crx_obiekt.Name = sPoleZGTUTest AndAlso crx_obiekt.Kind = CRAXDRT.CRObjectKind.crFieldObject Then
                            crx_fldSymb = crx_obiekt
                        End If
                        If crx_obiekt.Name = "z1PozycjaZGTUf1" AndAlso crx_obiekt.Kind = CRAXDRT.CRObjectKind.crFieldObject Then
                            crx_fldJPKField = crx_obiekt
                            ' An existing GTU field means the item part was already added, so the
                            ' info text is returned and nothing further is changed.
                            Return "<b><r>INFO:</r></b> Wzorzec posiada już funkcję drukowania GTU na pozcyji"
                        End If
                    Next

                    ' The column heading is looked for in the first page-header section.
                    For Each crx_obiekt As CRAXDRT.IReportObject In crx_Sec(1).ReportObjects
                        If crx_obiekt.Name = nazwaPoleJPK AndAlso crx_obiekt.Kind = CRAXDRT.CRObjectKind.crTextObject Then
                            crx_txt = crx_obiekt
                        End If
                    Next
                Else
                    Return "<b><r>BŁĄD:</r></b> Nie znaleziono wymaganych sekcji we wzorcu wydruku Details a lub nagłówka do tej sekcji"
                End If

                If crx_fldSymb IsNot Nothing AndAlso crx_txt IsNot Nothing Then

                    'Dorabiamy powiązania tabeli
                    Dim crx_tbl_DoGTU As CRAXDRT.DatabaseTable
                    Dim crx_DoGTUTbl As CRAXDRT.DatabaseTable
                    Dim crx_ToGTUId, crx_DokToGTUId As CRAXDRT.DatabaseFieldDefinition
                    Dim bIsObroty As Boolean

                    cn = "Provider=SQLOLEDB.1;" & If(lbWinAuth, "Integrated Security=SSPI;Persist Security Info=False", "") & ";Initial Catalog=""" & DBName & """;Data Source=" & lsSqlSrv & ";Use Procedure for Prepare=1;Auto Translate=True;Packet Size=4096;Workstation ID=GETITCYNOZA;Use Encryption for Data=False;TrustServerCertificate=True"
                    CrxR.Application.LogOnServerEx("pdsoledb.dll", lsSqlSrv, DBName, lsSqlLoign, If(String.IsNullOrEmpty(lsSqlPassWd.Trim), Nothing, lsSqlPassWd), "OLE DB", cn)
                    
                    ' tw__Towar is added and then found from the end and renamed TowarDoGTU, the
                    ' alias that NazSymPkwiuZGTU and CrxUsunJPK_VAT use.
                    CrxR.Database.Tables.Add("tw__Towar", "", cn, CRAXDRT.CRDatabaseType.crStandardDatabase, "pdsoledb.dll", lsSqlSrv, "OLE DB", DBName, lsSqlLoign, lsSqlPassWd)

                    bIsObroty = False
                    bIsTable2 = False
                    crx_ToGTUId = Nothing
                    crx_tbl_DoGTU = Nothing
                    crx_DokToGTUId = Nothing
                    crx_DoGTUTbl = Nothing

                    For i2 As Integer = CrxR.Database.Tables.Count To 1 Step -1
                        crx_tbl_DoGTU = CrxR.Database.Tables.Item(i2)

                        If crx_tbl_DoGTU.Name.Contains("tw__Towar") Then
                            crx_tbl_DoGTU.Name = "TowarDoGTU"
                            crx_DokToGTUId = crx_tbl_DoGTU.Fields.GetItemByName("tw_Id")
                            bIsTable2 = True
                            Exit For
                        End If
                    Next

                    For Each crx_DoGTUTbl In CrxR.Database.Tables
                        If Not bIsObroty Then
                            If crx_DoGTUTbl.Name.Contains("Obroty") Then
                                crx_ToGTUId = crx_DoGTUTbl.Fields.GetItemByName("ob_TowId")
                                bIsObroty = True
                                Exit For
                            End If
                        End If
                    Next

                    ' Joins the first table whose alias contains "Obroty", on ob_TowId, to
                    ' TowarDoGTU.tw_Id, so each item line reaches its product's JPK group.
                    If bIsTable2 AndAlso bIsObroty AndAlso crx_tbl_DoGTU.TestConnectivity Then
                        CrxR.Database.Links.Add(crx_DoGTUTbl, crx_tbl_DoGTU, crx_ToGTUId, crx_DokToGTUId, CRAXDRT.CRLinkJoinType.crJTEqual, CRAXDRT.CRLinkLookUpType.crLookupParallelTables)
                    Else
                        Return "<b><r>BŁĄD:</r></b> Nie udało się dodać tabeli Towary lub nie znaleziono odpowienich pól."
                    End If
                Else
                    Return "<b><r>BŁĄD:</r></b> Nie znaleziono wymaganych pól do których ma być dodane drukowanie GTU"
                End If
            Catch e As Exception
                Return "<b><r>BŁĄD</r></b> wyszukania odpowienich pól lub dodania tabeli Towary. Opis błędu: " & e.Message
            End Try


            Try
                bIsFormula = False
                crx_form = Nothing
                For Each crx_form In CrxR.FormulaFields
                    If crx_form.FormulaFieldName = "NazSymPkwiuZGTU" Then
                        bIsFormula = True
                        Exit For
                    End If
                Next

                'NazSymPkwiuZGTU
                sPoleZGTUOrig = "stringVar GTUNz:= """";" & NewLine(1)
                ' Example with PKWiU "10.11" and group 6: the result is "10.11", a line feed, then
                ' "Kod: GTU6". CStr with 0 decimals keeps the group number integral, and a group
                ' of 0 or null adds nothing.
                sPoleZGTUOrig &= "if not ISNULL (" & codePoleJPK & ") then GTUNZ:=" & codePoleJPK & ";" & NewLine(1)
                sPoleZGTUOrig &= "if Not IsNull ({TowarDoGTU.tw_GrupaJpkVat}) AND {TowarDoGTU.tw_GrupaJpkVat}>0 then GTUnz:=IIF(Len (GTUnz)>0,GTUnz+chr (10),"""")+""Kod: GTU""+CStr ({TowarDoGTU.tw_GrupaJpkVat},0);" & NewLine(1)
                sPoleZGTUOrig &= "GTUNz;" & NewLine(1)
                ' An existing formula of that name gets its text replaced rather than a duplicate
                ' being added.
                If Not bIsFormula OrElse crx_form Is Nothing Then
                    crx_form = CrxR.FormulaFields.Add("NazSymPkwiuZGTU", sPoleZGTUOrig)
                Else
                    crx_form.Text = sPoleZGTUOrig
                End If

                ' bIsTable is always False here, because an existing field returned earlier, so a
                ' new field object is added to the item section.
                If Not bIsTable Then
                    crx_fldJPKField = crx_SekcjaPaska.AddFieldObject("{@NazSymPkwiuZGTU}", 320, 45)
                    crx_fldJPKField.Name = "z1PozycjaZGTUf1"
                End If

                ' This check happens after the formula and field were added, but the returned text
                ' is non-empty, so crx_PrzerobWzorce does not save the report.
                If crx_fldSymb.Suppress Then
                    Return "Wybrane pole pozycji dokumentu: " & opisGTU & " nie jest aktualnie widoczne. Nie można dorobić drukowania kodu GTU"
                Else
                    ' The new field copies position, size, font and text formatting from the
                    ' column it replaces, so it sits exactly where that column prints.
                    With crx_fldJPKField
                        .HorAlignment = crx_fldSymb.HorAlignment
                        .CanGrow = True
                        .MaxNumberOfLines = 0
                        .TextColor = crx_fldSymb.TextColor
                        .BackColor = crx_fldSymb.BackColor
                        .Left = crx_fldSymb.Left
                        .LeftIndent = crx_fldSymb.LeftIndent
                        .SetLineSpacing(crx_fldSymb.LineSpacing, crx_fldSymb.LineSpacingType)
                        .Top = crx_fldSymb.Top
                        .TextFormat = crx_fldSymb.TextFormat
                        .Width = crx_fldSymb.Width
                        .Height = crx_fldSymb.Height
                        .Font.Name = crx_fldSymb.Font.Name
                        .Font.Size = crx_fldSymb.Font.Size
                        .Font.Bold = crx_fldSymb.Font.Bold
                        .Font.Charset = crx_fldSymb.Font.Charset
                        .Font.Italic = crx_fldSymb.Font.Italic
                        .Font.Underline = crx_fldSymb.Font.Underline
                        .Font.Weight = crx_fldSymb.Font.Weight
                    End With

                End If
                ' The two conditions are opposites: for the seller whose NIP equals adrNIP the
                ' original column is hidden and the GTU field shown, and for any other NIP the
                ' reverse holds.
                crx_fldSymb.ConditionFormula("Suppress") = "iif (Replace (Replace (Replace (Replace ({?pdm_NIP}, ""NIP:"",""""),""PL"",""""),""-"" ,""""),"" "","""")<>""" & adrNIP.Replace(" ", "").Replace("-", "").Replace("PL", "") & """,False,True)"
                crx_fldJPKField.ConditionFormula("Suppress") = "iif (Replace (Replace (Replace (Replace ({?pdm_NIP}, ""NIP:"",""""),""PL"",""""),""-"" ,""""),"" "","""")=""" & adrNIP.Replace(" ", "").Replace("-", "").Replace("PL", "") & """,False,True)"

                ' The suffix is added only once, because a heading already containing "GTU" is
                ' left as it is.
                If Not crx_txt.Text.ToUpper.Contains("GTU") Then crx_txt.SetText(crx_txt.Text & " / Kod GTU")

            Catch e As Exception
                sWynik = "<b><r>BŁĄD</r></b> dodania formuły do wyświetlania kodu GTU. Opis błędu: " & e.Message
            End Try

        End If

        Return sWynik
    End Function

    ''' <summary>
    ''' Reads the saved .rpt, compresses it with zlib and stores it with the MD5 of the uncompressed
    ''' bytes in one transaction. Returns True only when sql_Exec reports success and the commit
    ''' does not throw. Any exception, including a missing or empty file, gives False.
    ''' </summary>
    Private Function CrxUpdateWzorzecDB(ByVal WzPlikid As Integer, ByVal WzId As Integer, ByVal WzCrxFileName As String, ByVal SqlConn As SqlConnection, ByVal OznaczZewnPlik As Boolean) As Boolean
        Dim crx_UpdateWzorzecDB As Boolean = False
        Dim arr_WzorzecBuff() As Byte
        Dim arr_WzorzecSrc() As Byte
        Dim arr_MD5SrcOut() As Byte
        Dim SqlParams(1) As SqlParameter

        Try
            arr_WzorzecBuff = System.IO.File.ReadAllBytes(WzCrxFileName)
            If arr_WzorzecBuff IsNot Nothing AndAlso arr_WzorzecBuff.Length > 0 Then
                'Kompresja ponościowa pliku crx
                arr_WzorzecSrc = DecodeEncodeZLIB(arr_WzorzecBuff, CompressionMode.Compress)
                If arr_WzorzecSrc IsNot Nothing AndAlso arr_WzorzecSrc.Length > 0 Then
                    Dim MD5 As New MD5CryptoServiceProvider
                    ' The hash is taken over the uncompressed report, not over the stored
                    ' compressed blob.
                    arr_MD5SrcOut = MD5.ComputeHash(arr_WzorzecBuff)
                    Dim MD5String As String = ""
                    ' Each byte becomes two uppercase hex digits, and bytes below 16 get a leading
                    ' zero. Example: 10 → "0A" and 255 → "FF", so the string is always 32
                    ' characters.
                    For i As Integer = 0 To arr_MD5SrcOut.Length - 1
                        MD5String = MD5String & If(arr_MD5SrcOut(i) < 16, "0", "") & Hex(arr_MD5SrcOut(i))
                    Next

                    SqlParams(0) = New SqlParameter("@parCrx", arr_WzorzecSrc) With {.SqlDbType = SqlDbType.Image}
                    SqlParams(1) = New SqlParameter("@parMd5", MD5String) With {.SqlDbType = SqlDbType.VarChar}

                    ' The second statement marks the template's source as 3 only when
                    ' OznaczZewnPlik is set. Otherwise "WHERE 1=0" updates no row, and the command
                    ' array keeps the same shape for sql_Exec.
                    Dim Sqcommand As String() = {"UPDATE dbo.wy_Plik SET wpl_PlikRaportu=@parCrx, wpl_SkrotMD5=@parMd5 WHERE wpl_Id=" & WzPlikid.ToString,
                                                 "UPDATE dbo.wy_Wzorzec SET wzw_zrodlo=3 WHERE " & If(OznaczZewnPlik, "wzw_Id=" & WzId.ToString, "1=0")}
                    ' The transaction is committed or rolled back here, based on the Boolean
                    ' result of sql_Exec.
                    Dim sqlTrans As SqlTransaction = SqlConn.BeginTransaction
                    crx_UpdateWzorzecDB = sql_Exec(SqlConn, True, Sqcommand, Nothing, sqlTrans, SqlParams, 1500)
                    Try
                        If crx_UpdateWzorzecDB Then
                            sqlTrans.Commit()
                        Else
                            sqlTrans.Rollback()
                        End If
                    Catch ex As Exception
                        crx_UpdateWzorzecDB = False
                    End Try
                End If
            End If
        Catch e As Exception
            crx_UpdateWzorzecDB = False
        End Try
        Return crx_UpdateWzorzecDB
    End Function

    ''' <summary>
    ''' Makes a string usable as a file name by replacing the double quote and every character from
    ''' GetInvalidFileNameChars with "_". Example: 'Faktura "A"/1.rpt' becomes 'Faktura _A__1.rpt'.
    ''' </summary>
    Private Function ReplaceCharFileName(Tekst As String) As String
        'Usunięcie niedozowlonych znaków
        Tekst = Tekst.Replace(Chr(34), "_")
        For Each IncChar In IO.Path.GetInvalidFileNameChars
            Tekst = Tekst.Replace(IncChar, "_")
        Next
        Return Tekst
    End Function

    ''' <summary>
    ''' Runs the bytes through a DotNetZip ZlibStream in write mode. With Compress the memory stream
    ''' receives zlib data, and with Decompress the same write path inflates into it. Close flushes
    ''' the final block, and ToArray still works on the closed MemoryStream. Any exception, such as
    ''' corrupt input or a Nothing array, returns Nothing.
    ''' </summary>
    Public Shared Function DecodeEncodeZLIB(InArray As Byte(), Direction As CompressionMode) As Byte()
        Dim output As New IO.MemoryStream()
        Try
            Dim zip_stream = New ZlibStream(output, Direction)
            For i As Integer = 0 To InArray.Length - 1
                zip_stream.WriteByte(InArray(i))
            Next
            zip_stream.Flush()
            zip_stream.Close()

            Return output.ToArray
        Catch e As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Opens a SqlClient connection to master on the stored server and then switches to BazaSQL
    ''' when one is given. It uses integrated security or the stored login and password, and adds a
    ''' connection timeout unless -1 is passed. On failure it reports through blad and returns
    ''' Nothing, so callers must check for Nothing.
    ''' </summary>
    Private Function lNewSqlConn(ByVal BazaSQL As String, Optional ConnectionTimeOut As Integer = -1) As SqlConnection
        Try

            lNewSqlConn = New SqlConnection("server=" & NameConnStr(lsSqlSrv) & ";" & If(lbWinAuth, "Integrated Security=SSPI", "uid=" & NameConnStr(lsSqlLoign) & ";pwd=" & NameConnStr(lsSqlPassWd)) & If(ConnectionTimeOut <> -1, ";Connection Timeout=" & ConnectionTimeOut.ToString, "") & ";database=master;Application Name=CynoZa2;")
            If lNewSqlConn.State <> ConnectionState.Open Then lNewSqlConn.Open()
            ' Connecting to master first and then switching lets a wrong database name fail at
            ' ChangeDatabase, where the blad message names the database.
            If Not String.IsNullOrEmpty(BazaSQL) Then lNewSqlConn.ChangeDatabase(BazaSQL)
        Catch ex As Exception
            blad("Błąd otwarcia bazy danych: " & BazaSQL, ex, Nothing, Nothing)
            lNewSqlConn = Nothing
        End Try
    End Function

End Class
