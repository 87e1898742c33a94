' Shows program and licence information, either as a brief splash screen or as a full about box.
' Callers normally go through init, which sets the mode, builds the controls and opens the form
' modally, so the Load and Shown handlers run afterwards and read the fields set there. Licence
' details (tax numbers, company name, licence number or expiry date) are read from shared values
' on Form1. Labels that may be too wide are shrunk in 0.25-point font steps until they fit 295
' pixels.
Imports System.Threading
Public Class fm_about
    Inherits System.Windows.Forms.Form

    Public SplashScreen As Boolean = True
    Public SplashTime As Integer = 0
    Public LicenseLoaded As Boolean = False
    ''' <summary>
    ''' Set by init; when True, a numbered licence line also shows the permission level.
    ''' </summary>
    Dim LPokazWersjaUprawnien As Boolean = False

#Disable Warning IDE1006 ' Naming Styles
    Public InitOK As Boolean = False

#Enable Warning IDE1006 ' Naming Styles

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Form_Load(ByVal sendes As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim fsize As Single
        Dim strNip As String
        Dim fmTip As New System.Windows.Forms.ToolTip()
        If SplashScreen = True Then
            ' Builds the controls here only when the form is loaded without going through init.
            If lb_program_nazwa Is Nothing Then Me.InitializeComponent()
            fsize = 9.75
            ' Width is rechecked after each font change; from 9.75 the loop runs at most 19 times,
            ' stopping at 5.
            Do While lb_program_nazwa.Width > 295 And fsize > 5
                fsize = fsize - 0.25
                lb_program_nazwa.Font = New Font("Microsoft Sans Serif", fsize, FontStyle.Bold)
            Loop
            Windows.Forms.Application.DoEvents()
            System.Threading.Thread.Sleep(500)
            Exit Sub
        End If
        fsize = 9.75
        Do While lb_program_nazwa.Width > 295 And fsize > 5
            fsize = fsize - 0.25
            lb_program_nazwa.Font = New Font("Microsoft Sans Serif", fsize, FontStyle.Bold)
        Loop

        fmTip.IsBalloon = True
        ' More than four comma-separated numbers are summarised, e.g. "1,2,3,4,5" gives "Wiele
        ' NIPów (5)", with the full list in a balloon tooltip on the four licence labels.
        Dim arrNips As String() = Form1.okNip.Trim().Split(","c)
        If arrNips.Length > 4 Then
            strNip = $"Wiele NIPów ({arrNips.Length.ToString()})"
            Dim npp As String = "Licencja dla NIP:"
            For Each nip In arrNips
                npp += Environment.NewLine + nip
            Next
            fmTip.SetToolTip(NipLabel, npp)
            fmTip.SetToolTip(lic_numer, npp)
            fmTip.SetToolTip(LicenseCompanyLabel, npp)
            fmTip.SetToolTip(lictxt, npp)
        Else
            strNip = "NIP: " + Form1.okNip.Trim()
        End If

        If Form1.licNazwa.Length = 0 Then
            lictxt.Visible = False
            LicenseCompanyLabel.Visible = False
        Else
            ' Line breaks become spaces so the company name stays on one line.
            LicenseCompanyLabel.Text = Form1.licNazwa.Replace(vbLf, " ").Replace(vbCr, " ")
            LicenseCompanyLabel.Visible = True
            lictxt.Visible = True
        End If
        If Form1.LicencjaOpcje > 0 Then
            lic_numer.Visible = True
            ' 99999 marks a time-limited licence, shown with its expiry date instead of a number.
            If Form1.LicencjaOpcje = 99999 Then
                lic_numer.Text = "Licencja czasowa do dnia: " + dt2str(Form1.DataWaznosci, Daty2StrEnum.Dt2StrPolska)
            Else
                lic_numer.Text = "Numer Licencji: " + Form1.LicencjaOpcje.ToString + If(LPokazWersjaUprawnien = True, " (Poziom uprawnień: " + Form1.WersjaUprawenien.ToString + ")", "")
            End If
        Else
            lic_numer.Visible = False
        End If
        fsize = 8.25
        If Not String.IsNullOrEmpty(strNip) Then
            NipLabel.Text = strNip
            NipLabel.Visible = True
            ' Lets the label take its new text before its width is measured.
            Application.DoEvents()
            While NipLabel.Width > 295 And fsize > 5
                fsize = fsize - 0.25
                NipLabel.Font = New Font("Microsoft Sans Serif", fsize, FontStyle.Regular)
            End While
            Me.Refresh()
            Application.DoEvents()

            fsize = 8.25
            While LicenseCompanyLabel.Width > 295 And fsize > 5

                fsize = fsize - 0.25
                LicenseCompanyLabel.Font = New Font("Microsoft Sans Serif", fsize)
            End While
        End If
        Me.Refresh()
        Application.DoEvents()
    End Sub

    Private Sub Form_Load_s(ByVal sendes As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If SplashScreen = True And SplashTime > 0 Then
            ' Waits in 100 ms steps while still processing events, e.g. 2500 gives 25 steps; the
            ' count must fit in a Byte, so values up to 25500 work.
            For i As Byte = 1 To CByte(SplashTime / 100)
                Windows.Forms.Application.DoEvents()
                System.Threading.Thread.Sleep(100)
            Next
            Me.Close()
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        LinkLabel1.LinkVisited = True
        System.Diagnostics.Process.Start("http://www.software.example")
    End Sub
    ''' <summary>
    ''' Fields must be set and controls created before ShowDialog, because Load reads them;
    ''' ShowDialog blocks until the form closes.
    ''' </summary>
    Public Sub init(Optional FormSplashScreen As Boolean = False, Optional PokazWersjeUprawnien As Boolean = False)
        SplashScreen = FormSplashScreen
        InitializeComponent()
        LPokazWersjaUprawnien = PokazWersjeUprawnien
        If Form1.okNip.Trim().Length = 0 Then
            NipLabel.Visible = False
        End If
        ControlBox = False
        ShowDialog()
    End Sub
End Class
