' Runs batch modifications of print templates stored in the company database, one ticked grid row
' at a time, and loads a template's current header and footer heights into the form. Button
' handlers turn options into an operation number plus bPar/iPar flags and pass them to
' bt_crx_wykonaj_modyfikacje. That method checks the form, starts the logging BackgroundWorker and
' sends each ticked row to RunInSandbox. RunInSandbox runs
' CrystalReportSandWorker.crx_PrzerobWzorce inside a new AppDomain that is unloaded after each
' template. Progress and results go through LogResult and the shared fields bgwLogResult,
' bgwLogResult_work and _cancelState, and a busy check allows only one run at a time. Two helpers
' convert between bytes and hexadecimal text.
Imports System.Data.SqlClient
Imports System.ComponentModel
Imports System.Threading

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region "Definicje formularzy"


#End Region

    ''' <summary>
    ''' Shared driver for the modification buttons. RodzajOperacji selects the change, InfoRodzaj
    ''' heads the log and PytanieRodzaj is the confirmation question. sPathDir, bPar1-5 and iPar1-2
    ''' are passed unchanged to RunInSandbox for every ticked row. If a guard fails, the method
    ''' shows a tooltip and returns before anything is confirmed.
    ''' </summary>
    Private Sub bt_crx_wykonaj_modyfikacje(ByVal btCrx As Button,
                                           ByVal RodzajOperacji As Integer,
                                           ByVal InfoRodzaj As String,
                                           ByVal PytanieRodzaj As String,
                                           ByVal DozwoloneTypyPlikow() As Integer,
                                           Optional ByVal sPathDir As String = "",
                                           Optional ByVal bPar1 As Boolean = False,
                                           Optional ByVal bPar2 As Boolean = False,
                                           Optional ByVal bPar3 As Boolean = False,
                                           Optional ByVal bPar4 As Boolean = False,
                                           Optional ByVal bPar5 As Boolean = False,
                                           Optional ByVal iPar1 As Integer = 0,
                                           Optional ByVal iPar2 As Integer = 0
                                          )

        Dim RetInfo As String
        Dim TypPliku As Integer
        Dim i As Integer
        Dim j As Integer
        Dim PodNIP As String
        Dim emailPodmiotu As String
        Dim nazwaWzorca As String
        Dim wKatalogKopii As String
        Dim wOznaczZewnetrzne As Boolean

        Dim Prompt As MsgBoxResult

        Dim bByloUdane As Boolean = False
        Dim iSelected As Integer = 0

        Dim wVerPodmiotu As Integer

        ' Guards run in this order: feature flag, SQL login, a non-empty DTcrxP, then a selected
        ' company. Each failure shows a tooltip on the calling button.
        If bWersjaPlus = False Then
            TipShowUni(btCrx, ToolTip1, "Opcja wymaga CynoZa PLUS", True, 1.5D)
            Exit Sub
        End If

        If bZalogowano = False Then
            TipShowUni(btCrx, ToolTip1, "Nie zalogowano do SQLa", True, 1.5D)
            Exit Sub
        End If

        If DTcrxP.Rows.Count = 0 Then
            TipShowUni(btCrx, ToolTip1, "Nie ma co robić", True, 1.5D)
            Exit Sub
        End If

        If cmb_pdm11_crx.SelectedIndex < 0 Then
            TipShowUni(btCrx, ToolTip1, "Nie jest wybrany podmiot", True, 1.5D)
            Exit Sub
        End If

        Try
            ' When a backup is requested, the directory must be non-blank and must exist.
            ' Otherwise the tooltip points at the directory box and the run stops.
            If ch_crx_ZrobKopie.Checked Then
                If String.IsNullOrEmpty(tx_crx_kopia_katalog.Text.Trim) Then
                    TipShowUni(tx_crx_kopia_katalog, ToolTip1, "Wskaż katalog do kopii zapasowej", True, 1.5D)
                    Exit Sub
                Else
                    If Not String.IsNullOrEmpty(tx_crx_kopia_katalog.Text.Trim) Then
                        If Not IO.Directory.Exists(tx_crx_kopia_katalog.Text.Trim) Then
                            TipShowUni(tx_crx_kopia_katalog, ToolTip1, "Błedny katalog kopii zapasowej", True, 1.5D)
                            Exit Sub
                        End If
                    End If
                End If
            End If
        Catch ex As Exception

        End Try


        ' bgwLogResult_work is set just before the worker starts below and is polled at the end.
        ' Refusing here keeps bgwLogResult and _cancelState owned by a single run.
        If bgwLogResult_work Then
            blad("Trwa inna operacja", Nothing, Nothing, Nothing)
            Exit Sub
        End If

        iSelected = 0

        ' DefaultButton2 makes No the default answer, so pressing Enter declines.
        Prompt = MsgBox(PytanieRodzaj, MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Pytanie")

        If Prompt = vbYes Then

            ' Without a backup copy, the user must answer Yes to a second question about a
            ' database archive before the run continues.
            If Not ch_crx_ZrobKopie.Checked Then
                Prompt = MsgBox("Wybrano modyfikację wzorców wydruku bez tworzenia ich kopii. Czy wykonano archiwizację bazy dancyh ?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Pytanie o archiwizację")
                If Prompt = vbNo Then
                    Exit Sub
                End If
            End If

            ' The tab stays locked for the whole run and is unlocked only after the logging worker
            ' has finished.
            TabWzroceWydruku.Enabled = False

            ' Cleared so the wait loop below cannot accept state left over from an earlier run.
            _cancelState = Nothing

            bgwLogResult = New BackgroundWorker() With {.WorkerSupportsCancellation = True}
            bgwLogResult_work = True
            bgwLogResult.RunWorkerAsync()
            ' Blocks the UI thread in 100 ms steps until _cancelState has been assigned and
            ' reports InitOK. The row loop reads _cancelState.Przerwij, so the object must exist
            ' first.
            While IsNothing(_cancelState) OrElse _cancelState.InitOK = False
                Threading.Thread.Sleep(100)
            End While

            ' An empty path is passed when no backup is wanted.
            If ch_crx_ZrobKopie.Checked Then
                wKatalogKopii = tx_crx_kopia_katalog.Text.Trim
            Else
                wKatalogKopii = ""
            End If

            wOznaczZewnetrzne = ch_crx_OznaczZewn.Checked

            LogResult(InfoRodzaj & NewLine(1) & vbNewLine)

            ' A non-empty result from the pre-check is logged and the whole row loop is skipped.
            ' The closing steps after it still run.
            RetInfo = CrxDodatkoweSprawdzaniaPodmiotow(RodzajOperacji)

            If Not String.IsNullOrEmpty(RetInfo) Then
                LogResult(RetInfo & NewLine(1))
            Else

                i = 0
                ' j counts every grid row, ticked or not. It is only divided inside the loop, so
                ' an empty grid never divides by zero.
                j = grid_crx_popraw.Rows.Count

                ' The bar is shown only while the form itself is enabled.
                ProgressBar.Visible = Me.Enabled
                ProgressBar.Value = 0

                Me.Refresh()
                Application.DoEvents()

                ' All three values come from the podmioty row at the combo's index, so the combo
                ' order must match the row order of podmioty.
                wVerPodmiotu = WersjaGT(podmioty.Rows(cmb_pdm11_crx.SelectedIndex).Item("pd_Wersja").ToString)
                PodNIP = podmioty.Rows(cmb_pdm11_crx.SelectedIndex).Item("adr_Nip").ToString
                emailPodmiotu = podmioty.Rows(cmb_pdm11_crx.SelectedIndex).Item("pd_licEmail").ToString.Trim

                For Each dVr As DataGridViewRow In grid_crx_popraw.Rows
                    ' Checked before each row, so a cancel takes effect between templates, never
                    ' in the middle of one.
                    If _cancelState.Przerwij = True Then
                        LogResult(vbNewLine & NewLine(1) & "!!! PRZERWANO !!!")
                        Exit For
                    End If

                    ' Progress uses the count before this row. With j = 4 the bar shows 0, 25, 50
                    ' and 75, then 100 after the loop. Int truncates, so j = 3 gives 0, 33 and 66.
                    ProgressBar.Value = Int((i / j) * 100)
                    LogProcent(Int((i / j) * 100))
                    MainStatusStrip.Refresh()
                    Application.DoEvents()

                    i += 1

                    ' Only rows whose Zaznacz cell is ticked are processed. iSelected counts them
                    ' for the "nothing ticked" message.
                    If CType(dVr.Cells("Zaznacz").Value, Boolean) Then
                        iSelected += 1
                        nazwaWzorca = dVr.Cells("wzw_Nazwa").Value.ToString.Trim

                        LogResult("Wzorzec: " & nazwaWzorca)

                        TypPliku = CInt(dVr.Cells("wzw_Typ").Value)

                        ' Argument order matters. The pd_licEmail value in emailPodmiotu fills the
                        ' sSqlDB slot, the same value bt_crx_NagStop_Wgraj passes to NewSqlConn.
                        RetInfo = RunInSandbox(CInt(dVr.Cells("wzw_id").Value), nazwaWzorca, RodzajOperacji, wKatalogKopii, wOznaczZewnetrzne, TypPliku, DozwoloneTypyPlikow, wVerPodmiotu, PodNIP, tx_SqlSrv.Text, tx_SqlLogin.Text, tx_SqlPasswd.Text, emailPodmiotu, ch_sqlauth.Checked, sPathDir, bPar1, bPar2, bPar3, bPar4, bPar5, iPar1, iPar2)

                        LogResultRTF("...." & RetInfo & NewLine(1))

                        ' A row counts as successful when its upper-cased result contains >OK< and
                        ' does not contain BŁĄD. One success is enough to trigger the notice for
                        ' kinds 7 and 9 below.
                        If RetInfo.ToUpper.Contains(">OK<") AndAlso Not RetInfo.ToUpper.Contains("BŁĄD") Then
                            bByloUdane = True
                        End If

                    End If

                Next

                ProgressBar.Value = 100
                ProgressBar.Visible = False

                If iSelected = 0 Then
                    LogResult(NewLine(1) & "Nie zaznaczono żadnego wzorca do przeróbki")
                End If

            End If


            ' For kinds 7 and 9, the notice tells the user to open each reworked template and
            ' confirm it. It goes to both the log and a dialog, and only when at least one row
            ' succeeded.
            If RodzajOperacji = 7 Or RodzajOperacji = 9 '2024-04-28
                If bByloUdane Then '2024-04-28
                    LogResultRTF(NewLine(1) & "UWAGA !!!" & NewLine(1) & "Aby przerobione wzorce działały poprawnie, należy przed uruchomieniem wydruku" & NewLine(1) & "wejść w parametry każdego przerobionego wzorca (Administracja->Wzorce Wydruku) i skorzystać z opcji <b>Wypróbuj</b>, a następnie zamknąć <b>koniecznie przez OK</b>")

                    JR.Utils.GUI.Forms.FlexibleMessageBox.Show("<c><b>UWAGA !!!!</b><cr>" &
                                                        "Aby przerobione wzorce działały poprawnie,<cr>" &
                                                        "należy przed uruchomieniem wydruku wejść w parametry<cr>" &
                                                        "każdego przerobionego wzorca (Administracja->Wzorce Wydruku)<cr>" &
                                                        "i skorzystać z opcji <b>Wypróbuj</b>, a następnie zamknąć <b>koniecznie przez OK</b><cr>" &
                                                        "</c>", "UWAGA !!!!", MessageBoxButtons.OK, MessageBoxIcon.Information)

                End If
            End If

            LogPrzyciski()

            i = 0

            ' Waits for the logging worker to clear bgwLogResult_work. It sleeps 500 ms per pass
            ' and pumps messages every fourth pass, about every two seconds; i is reused as the
            ' pass counter.
            While bgwLogResult_work
                Thread.Sleep(500)

                i += 1
                If i = 4 Then
                    Application.DoEvents()
                    i = 0
                End If
            End While

            TabWzroceWydruku.Enabled = True

            MeTopMost(Me)

            btCrx.Focus()

            ' Clears the SQL connection pools that the run filled, so pooled connections do not
            ' outlive the batch.
            SqlConnection.ClearAllPools()

        End If

    End Sub


    ''' <summary>
    ''' Runs one template modification in a new AppDomain and returns the worker's result text. If
    ''' creating the domain or the call throws, it returns a sandbox error text instead. All
    ''' parameters are passed unchanged to crx_PrzerobWzorce.
    ''' </summary>
    Public Function RunInSandbox(ByVal wzId As Integer,
                                 ByVal NazwaWzorca As String,
                                 ByVal RodzajPrzerobki As Integer,
                                 ByVal KatalogKopia As String,
                                 ByVal OznaczZewn As Boolean,
                                 ByVal iTypPliku As Integer,
                                 ByVal DozwoloneTypyPlikow() As Integer,
                                 ByVal pdmWersjaGT As Integer,
                                 ByVal adrNIP As String,
                                 ByVal sSqlSrv As String,
                                 ByVal sSqlLoign As String, ByVal sSqlPassWd As String, ByVal sSqlDB As String, ByVal bWinAuth As Boolean,
                                 ByVal sPathDir As String,
                                 ByVal bPar1 As Boolean,
                                 ByVal bPar2 As Boolean,
                                 ByVal bPar3 As Boolean,
                                 ByVal bPar4 As Boolean,
                                 ByVal bPar5 As Boolean,
                                 ByVal iPar1 As Integer,
                                 ByVal iPar2 As Integer
) As String

        Dim domain As AppDomain = Nothing
        Dim RetInfo As String = ""

        Try
            ' Tworzymy specjalną konfigurację AppDomain
            Dim setup As New AppDomainSetup()

            ' Upewniamy się, że nowa domena "widzi" katalogi aplikacji
            setup.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory

            ' Tworzymy "piaskownicę" (nową domenę wykonawczą o unikalnej nazwie)
            domain = AppDomain.CreateDomain("CrystalSandbox_" & Guid.NewGuid().ToString(), Nothing, setup)

            ' Pobieramy typ roboczy
            Dim t = GetType(CrystalReportSandWorker)

            ' Wywołujemy kod wewnątrz domeny, returnujac wynik
            Dim worker = CType(domain.CreateInstanceAndUnwrap(t.Assembly.FullName, t.FullName), CrystalReportSandWorker)

            ' This string is what the caller scans for >OK< and BŁĄD.
            RetInfo = worker.crx_PrzerobWzorce(wzId, NazwaWzorca, RodzajPrzerobki, KatalogKopia, OznaczZewn, iTypPliku, DozwoloneTypyPlikow, pdmWersjaGT, adrNIP, sSqlSrv, sSqlLoign, sSqlPassWd, sSqlDB, bWinAuth, sPathDir, bPar1, bPar2, bPar3, bPar4, bPar5, iPar1, iPar2)

        Catch ex As Exception
            ' This text never contains >OK<, so the caller counts the row as failed.
            RetInfo = "Błąd krytyczny piaskownicy: " & ex.Message

        Finally
            ' Bezwzględne niszczenie domeny
            If domain IsNot Nothing Then
                ' The unload runs on success and on failure, so every template starts in a fresh
                ' domain.
                AppDomain.Unload(domain)
            End If
            ' The forced collection and finalizer wait also run after a failed call.
            GC.Collect()
            GC.WaitForPendingFinalizers()
        End Try

        Return RetInfo

    End Function

#Region "Raporty"

    ''' <summary>
    ''' Enables the header's minimum, current and new-height controls only while the header is
    ''' ticked. The footer handler below does the same for the footer.
    ''' </summary>
    Private Sub ch_crx_NagStop_Naglowek_CheckedChanged(sender As Object, e As EventArgs) Handles ch_crx_NagStop_Naglowek.CheckedChanged
        lb_crx_NagStop_NagMin.Enabled = ch_crx_NagStop_Naglowek.Checked
        tx_crx_NagStop_NagMin.Enabled = ch_crx_NagStop_Naglowek.Checked
        lb_crx_NagStop_NagAkt.Enabled = ch_crx_NagStop_Naglowek.Checked
        tx_crx_NagStop_NagAkt.Enabled = ch_crx_NagStop_Naglowek.Checked
        lb_crx_NagStop_NagNowa.Enabled = ch_crx_NagStop_Naglowek.Checked
        num_crx_NagStop_NagNowa.Enabled = ch_crx_NagStop_Naglowek.Checked
    End Sub

    Private Sub ch_crx_NagStop_Stopka_CheckedChanged(sender As Object, e As EventArgs) Handles ch_crx_NagStop_Stopka.CheckedChanged
        lb_crx_NagStop_StoMin.Enabled = ch_crx_NagStop_Stopka.Checked
        tx_crx_NagStop_StoMin.Enabled = ch_crx_NagStop_Stopka.Checked
        lb_crx_NagStop_StoAkt.Enabled = ch_crx_NagStop_Stopka.Checked
        tx_crx_NagStop_StoAkt.Enabled = ch_crx_NagStop_Stopka.Checked
        lb_crx_NagStop_StoNowa.Enabled = ch_crx_NagStop_Stopka.Checked
        num_crx_NagStop_StoNowa.Enabled = ch_crx_NagStop_Stopka.Checked
    End Sub

    Private Sub bt_crx_NagStop_Przerob_Click(sender As Object, e As EventArgs) Handles bt_crx_NagStop_Przerob.Click

        ' Warns only about a ticked section: a header below 3 or a footer below 0.6 prompts. For
        ' example, a footer of 0.5 with the footer unticked does not prompt. Answering No, which
        ' is the default, cancels.
        If ((ch_crx_NagStop_Naglowek.Checked AndAlso num_crx_NagStop_NagNowa.Value < 3) OrElse (ch_crx_NagStop_Stopka.Checked AndAlso CDbl(num_crx_NagStop_StoNowa.Value) < 0.6)) Then
            If MsgBox("UWAGA !!!" & NewLine(1) & "Nowe wartości parametrów są bardzo niskie. Czy na pewno są prawidłowe ?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Pytanie") = vbNo Then
                Exit Sub
            End If
        End If

        If ch_crx_NagStop_Naglowek.Checked OrElse ch_crx_NagStop_Stopka.Checked Then
            ' Operation kind 2. bPar1 and bPar2 tell which sections to change, and iPar1 and iPar2
            ' carry the new heights in 0.01 cm.
            bt_crx_wykonaj_modyfikacje(bt_crx_NagStop_Przerob, 2,
                                      "Zmiana wysokości Nagłówka/Stopki strony:", "Czy na pewno zmienić wysokość nagłówka/Stopki strony wzorca wydruku ?",
                                      New Integer() {}, "",
                                      ch_crx_NagStop_Naglowek.Checked,
                                      ch_crx_NagStop_Stopka.Checked,
                                      False,
                                      False,
                                      False,
                                      CInt(num_crx_NagStop_NagNowa.Value * 100),
                                      CInt(num_crx_NagStop_StoNowa.Value * 100)
                                     )
        Else

            ' Reached when neither the header nor the footer is ticked.
            TipShowUni(bt_crx_NagStop_Przerob, ToolTip1, "Nie wybrano co robić", True, 1.5D)

        End If

    End Sub

    ''' <summary>
    ''' Reads the header and footer heights of the template in the current grid row. It shows them
    ''' in centimetres with two decimals as minimum, current and prefilled new value. Unlike the
    ''' batch path, the report is opened in this domain and only fills the form.
    ''' </summary>
    Private Sub bt_crx_NagStop_Wgraj_Click(sender As Object, e As EventArgs) Handles bt_crx_NagStop_Wgraj.Click


        Dim cnSQL As SqlConnection = Nothing ' Połączenie z sql
        Dim dtTmp As New DataTable

        Dim iSelected As Integer
        Dim iId As Integer
        Dim iPlikId As Integer
        Dim sTmpRptFile As String

        Dim baSnapZrodlo() As Byte
        Dim baSnap() As Byte

        Dim dcMin As Decimal
        Dim dcAkt As Decimal

        Dim CR_APP As CRAXDRT.Application = Nothing
        Dim CR_REP As CRAXDRT.Report = Nothing

        Dim CRX_ERR As Boolean

        ' Sprawdzenie czy jestesmy zalogowani do sql
        If bZalogowano = False Then
            TipShowUni(bt_crx_NagStop_Wgraj, ToolTip1, "Nie zalogowano do SQLa", True, 1.5D)
            Exit Sub
        End If

        If DTcrxP.Rows.Count = 0 Then
            TipShowUni(bt_crx_NagStop_Wgraj, ToolTip1, "Nie ma co robić", True, 1.5D)
            Exit Sub
        End If

        If cmb_pdm11_crx.SelectedIndex < 0 Then
            TipShowUni(bt_crx_NagStop_Wgraj, ToolTip1, "Nie jest wybrany podmiot", True, 1.5D)
            Exit Sub
        End If

        If bgwLogResult_work Then
            blad("Trwa inna operacja", Nothing, Nothing, Nothing)
            Exit Sub
        End If

        ' Needs a selected row and a valid current cell. The template id is then taken from
        ' CurrentRow, not from SelectedRows.
        If (grid_crx_popraw.SelectedRows.Count = 0 OrElse grid_crx_popraw.CurrentRow Is Nothing OrElse (grid_crx_popraw.CurrentCellAddress.X < 0 OrElse grid_crx_popraw.CurrentCellAddress.Y < 0)) Then

            TipShowUni(grid_crx_popraw, ToolTip1, "Wybierz wzorzec", True, 1.5D)
            Exit Sub

        End If


        Try

            iSelected = CInt(grid_crx_popraw.CurrentRow.Cells("wzw_id").Value)

            ' The connection is built from the selected company's pd_licEmail value.
            cnSQL = NewSqlConn(podmioty.Rows(cmb_pdm11_crx.SelectedIndex).Item("pd_licEmail").ToString.Trim, 0)
            If cnSQL.State <> ConnectionState.Open Then cnSQL.Open()

            ' Pobranie pliku wzorca z bazy firmowej
            If sql_Select(cnSQL, True, dtTmp, "SELECT wpl_Id,wpl_NazwaPliku,wpl_SkrotMD5 FROM dbo.wy_Plik WHERE wpl_NrStrony=0 AND wpl_WzorzecId=" & iSelected.ToString, Nothing, Nothing, 1500, Nothing) AndAlso dtTmp.Rows.Count = 1 Then

                ' Only page 0 of the template is read, and only when exactly one file row matches.
                ' Any other result ends the handler without a message.
                iPlikId = CInt(dtTmp.Rows(0).Item("wpl_id"))

                ' Each early exit here closes the connection itself, because Exit Sub skips the
                ' closing blocks at the end.
                baSnapZrodlo = CrystalReportSandWorker.WczytajCrxRaport(cnSQL, iPlikId)

                If baSnapZrodlo Is Nothing OrElse baSnapZrodlo.Length = 0 Then
                    cnSQL.Close()
                    cnSQL.Dispose()
                    blad("BŁĄD: Pusty plik/brak pliku wzorca.", Nothing, Nothing, Nothing)
                    Exit Sub
                End If

                ' The stored bytes are zlib-compressed and are expanded before being written out.
                baSnap = CrystalReportSandWorker.DecodeEncodeZLIB(baSnapZrodlo, Ionic.Zlib.CompressionMode.Decompress)

                If baSnap Is Nothing OrElse baSnap.Length = 0 Then
                    cnSQL.Close()
                    cnSQL.Dispose()
                    blad("BŁĄD: Nie udało się zdekompresować pliku RPT.", Nothing, Nothing, Nothing)
                    Exit Sub
                End If

                ' The compressed copy is dropped once the decompressed bytes exist.
                baSnapZrodlo = Nothing

                ' GetTempFileName creates an empty file. That file is deleted and its name reused
                ' with .rpt appended, after deleting any file already at that path.
                sTmpRptFile = System.IO.Path.GetTempFileName
                CrystalReportSandWorker.DelFile(sTmpRptFile)

                sTmpRptFile = sTmpRptFile & ".rpt"
                CrystalReportSandWorker.DelFile(sTmpRptFile)

                Try
                    System.IO.File.WriteAllBytes(sTmpRptFile, baSnap)
                Catch ex As Exception
                    cnSQL.Close()
                    cnSQL.Dispose()
                    blad("BŁĄD zapisu pliku tymczasowego: " & sTmpRptFile & " Opis błedu: " & ex.Message, Nothing, Nothing, Nothing)

                    CrystalReportSandWorker.DelFile(sTmpRptFile)

                    Exit Sub
                End Try

                ' CRX_ERR records an open failure. The height fields are then left untouched, but
                ' the release steps below still run.
                Try
                    CR_APP = New CRAXDRT.Application
                    CR_REP = CR_APP.OpenReport(sTmpRptFile, CRAXDRT.CROpenReportMethod.crOpenReportByTempCopy)
                    CRX_ERR = False
                Catch ex As Exception
                    blad("BŁĄD Otwarcia pliku obiektu Crystal Reports. Opis błedu: " & ex.Message, Nothing, Nothing, Nothing)
                    CRX_ERR = True
                End Try

                If CRX_ERR = False Then

                    dcMin = 0
                    dcAkt = 0
                    iId = 0

                    ' Kind 1 reads the header and kind 2 the footer. dcMin and dcAkt are treated
                    ' as twips and converted to centimetres, and the new-height box starts at the
                    ' current height.
                    If CrystalReportSandWorker.CrxAktualneParametryNaglStopka(CR_REP, 1, dcMin, dcAkt, iId) Then
                        tx_crx_NagStop_NagMin.Text = CrystalReportSandWorker.CrxTwipToCm(CInt(dcMin)).ToString("0.00")
                        tx_crx_NagStop_NagAkt.Text = CrystalReportSandWorker.CrxTwipToCm(CInt(dcAkt)).ToString("0.00")
                        num_crx_NagStop_NagNowa.Text = CrystalReportSandWorker.CrxTwipToCm(CInt(dcAkt)).ToString("0.00")
                    Else
                        blad("Błąd pobrania danych wartości nagłówka", Nothing, Nothing, Nothing)
                    End If

                    If CrystalReportSandWorker.CrxAktualneParametryNaglStopka(CR_REP, 2, dcMin, dcAkt, iId) Then
                        tx_crx_NagStop_StoMin.Text = CrystalReportSandWorker.CrxTwipToCm(CInt(dcMin)).ToString("0.00")
                        tx_crx_NagStop_StoAkt.Text = CrystalReportSandWorker.CrxTwipToCm(CInt(dcAkt)).ToString("0.00")
                        num_crx_NagStop_StoNowa.Text = CrystalReportSandWorker.CrxTwipToCm(CInt(dcAkt)).ToString("0.00")
                    Else
                        blad("Błąd pobrania danych wartości stopki", Nothing, Nothing, Nothing)
                    End If

                End If

                Try
                    ' Zniszczenie obecnego raportu
                    If CR_APP IsNot Nothing Then '2024-04-18
                        CR_REP = CR_APP.NewReport
                    End If
                Catch ex As Exception

                End Try

                Thread.Sleep(100)

                ' The report is released, then the application, each in its own Try so that one
                ' failure does not stop the next.
                Try
                    If CR_REP IsNot Nothing Then '2024-04-18
                        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(CR_REP)
                        CR_REP = Nothing
                    End If
                Catch ex As Exception
                End Try

                Try
                    If CR_APP IsNot Nothing Then '2024-04-18
                        System.Runtime.InteropServices.Marshal.FinalReleaseComObject(CR_APP)
                        CR_APP = Nothing
                    End If
                Catch ex As Exception
                End Try
                ' Two collect-and-wait rounds with pauses run before the temporary file is
                ' deleted.
                GC.Collect()
                GC.WaitForPendingFinalizers()

                Thread.Sleep(100)

                GC.Collect()
                GC.WaitForPendingFinalizers()
                Thread.Sleep(500) '2024-04-18

                ' The temporary file is deleted only after the report objects are released.
                ' "Pobrane" appears only when the report opened.
                CrystalReportSandWorker.DelFile(sTmpRptFile)
                If CRX_ERR = False Then TipShowUni(bt_crx_NagStop_Wgraj, ToolTip1, "Pobrane", True, 1.5D)

            End If

        Catch ex As Exception
            blad("Błąd pobrania wartości domyślnych", ex, Nothing, Nothing)
        End Try

        ' Close and Dispose sit in separate Try blocks after the main block, so both run after
        ' success or a caught error. cnSQL stays Nothing if NewSqlConn was never reached.
        Try
            If cnSQL IsNot Nothing Then cnSQL.Close()
        Catch ex As Exception
        End Try

        Try
            If cnSQL IsNot Nothing Then cnSQL.Dispose()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Operation kind 3. ch_crx_NrNipOdbiorca is passed as bPar2 and every other flag is off. This
    ''' feature check reports through an error box rather than the tooltip the shared method uses.
    ''' </summary>
    Private Sub bt_crx_PlaOdb_Click(sender As Object, e As EventArgs) Handles bt_crx_PlaOdb.Click

        If bWersjaPlus = False Then
            blad("Opcja wymaga wykupionej funkcji Serwis GT2 PLUS", Nothing, Nothing, Nothing)
            Exit Sub
        End If

        bt_crx_wykonaj_modyfikacje(bt_crx_PlaOdb, 3,
                                  "Dorabianie obsługi drukowania odbiorcy TYLKO gdy inny niż płatnik:", "Czy na pewno dodać funkcję warunkowego drukowania odbiorcy do wybranych wzorców wydruku ?",
                                  New Integer() {}, "",
                                  False,
                                  ch_crx_NrNipOdbiorca.Checked,
                                  False,
                                  False,
                                  False,
                                  0,
                                  0
                                 )


    End Sub

    Private Sub pic_crx_plus_Click(sender As Object, e As EventArgs) Handles pic_crx_plus.Click
        ' Only shows the feature-required tooltip on the picture.
        TipShowUni(pic_crx_plus, "Opcja wymaga CynoZa PLUS", True, 1.5D)
        Exit Sub

    End Sub

    ''' <summary>
    ''' Joins each byte as upper-case hex, left-padded with zeros to LiczbaZnakow digits. For
    ''' example, {10, 255} gives 0AFF, and with LiczbaZnakow = 4 it gives 000A00FF. An empty array
    ''' gives an empty string.
    ''' </summary>
    Private Function Byte2Hex(byteData() As Byte, Optional ByVal LiczbaZnakow As Integer = 2) As String
        Dim sRet As String
        Dim s As String
        Dim i As Integer
        sRet = ""
        For i = 0 To byteData.Length - 1

            s = Hex(byteData(i))

            While s.Length < LiczbaZnakow
                s = "0" & s
            End While

            sRet = sRet & s

        Next i
        Return sRet
    End Function

    ''' <summary>
    ''' Parses text made of hex digit pairs into bytes, so 0AFF gives {10, 255}. Any character
    ''' outside 0-9 and A-F (case ignored), or a parse error, gives an empty array, as does an empty
    ''' string. With an odd length the last single digit is not read, so ABC gives {171}.
    ''' </summary>
    Private Function Hex2Byte(ByVal strHEX As String) As Byte()
        Dim BinaryFile() As Byte
        Dim iPocz As Integer
        Dim iPoz As Integer
        Dim byteVal As Byte
        Dim HexdecNumberDigits As Char
        ReDim BinaryFile(-1)
        iPocz = 0
        iPoz = 0
        ' This first pass only validates the text. iPocz serves as the error flag (-1) here and as
        ' the read position afterwards.
        For Each HexdecNumberDigits In strHEX.ToUpper
            If ((Asc(HexdecNumberDigits) >= 48 And Asc(HexdecNumberDigits) <= 57) Or (Asc(HexdecNumberDigits) >= 65 And Asc(HexdecNumberDigits) <= 70)) Then
            Else
                iPocz = -1
                Exit For
            End If
        Next
        If iPocz = 0 Then
            Try
                While iPocz < strHEX.Length - 1
                    byteVal = Byte.Parse(strHEX.Substring(iPocz, 2), System.Globalization.NumberStyles.HexNumber)
                    ' The array grows by one element for each parsed pair.
                    ReDim Preserve BinaryFile(iPoz)
                    BinaryFile(iPoz) = byteVal
                    iPocz = iPocz + 2
                    iPoz = iPoz + 1
                End While
            Catch ex As Exception
                ReDim BinaryFile(-1)
            End Try
        Else
            ReDim BinaryFile(-1)
        End If
        Hex2Byte = BinaryFile
    End Function

#End Region


End Class
