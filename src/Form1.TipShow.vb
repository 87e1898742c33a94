' Shows tooltips centred under a control, either on the form or on the controls tbc, tbc2 and
' tbc3, and runs the startup login dialog. The tbc variants can put each word on its own line, add
' the parent's location to the control's position, and then call ToolTip1.Show twice at the same
' point, for 1 ms and then for 5000 ms.
Imports System.IO.Compression
Imports Microsoft.Win32
Imports System.Data.SqlClient

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

#Region " Zmienne ogolne  "

#End Region '//// Zmienne ogolne 

#Region "  inne "
    ''' <summary>
    ''' The tip sits at the control's horizontal centre, one and a half heights below its top; a
    ''' control at (10, 40) sized 100x20 gets its tip at (60, 70).
    ''' </summary>
    Private Sub tipshow(ByVal obj As Control, ByVal tekst As String)
        ToolTip1.Show(tekst, Me, CInt(obj.Location.X + (obj.Size.Width / 2)), CInt(obj.Location.Y + 1.5 * obj.Size.Height), 1)
        ToolTip1.Show(tekst, Me, CInt(obj.Location.X + (obj.Size.Width / 2)), CInt(obj.Location.Y + 1.5 * obj.Size.Height), 5000)
    End Sub

    Private Sub tipshowtbc(ByVal obj As Control, ByVal tekst As String, Optional ByVal PodzielSlowa As Boolean = True)
        Dim tekst3 As String = tekst
        Dim slowa() As String
        Dim slowo As String
        Dim odje As Integer
        Dim odje2 As Integer
        Dim mojY As Integer
        ' Turns CR and LF into spaces, splits on spaces and appends Wspolne_GETIT.NewLine(1) after
        ' each non-blank word, so blank pieces from runs of spaces are dropped; with PodzielSlowa
        ' False the text is shown unchanged.
        If PodzielSlowa Then
            tekst3 = tekst.Replace(vbCr, " ").Replace(vbLf, " ").Replace("  ", " ")
            slowa = tekst3.Split(" "c)
            tekst3 = ""
            For Each slowo In slowa
                If Not String.IsNullOrEmpty(slowo.Trim) Then
                    tekst3 = tekst3 & slowo & Wspolne_GETIT.NewLine(1)
                End If
            Next
        End If

        odje = 0
        odje2 = 0

        ' Only a direct parent whose type is exactly GroupBox or Panel adds its location; derived
        ' types don't match the string, and obj must have a parent or this throws.
        If obj.Parent.GetType().ToString() = "System.Windows.Forms.GroupBox" Then
            odje = obj.Parent.Location.X
            odje2 = obj.Parent.Location.Y
        End If

        If obj.Parent.GetType().ToString() = "System.Windows.Forms.Panel" Then
            odje = obj.Parent.Location.X
            odje2 = obj.Parent.Location.Y
        End If

        ' Controls taller than 70 px get the tip at their vertical middle; with Y=40 and no
        ' offset, height 80 gives 80, height 20 gives 70.
        If obj.Size.Height > 70 Then
            mojY = CInt(odje2 + obj.Location.Y + Int(obj.Size.Height / 2))
        Else
            mojY = CInt(odje2 + obj.Location.Y + 1.5 * obj.Size.Height)
        End If

        ToolTip1.Show(tekst3, tbc, CInt(odje + obj.Location.X + (obj.Size.Width / 2)), mojY, 1)
        ToolTip1.Show(tekst3, tbc, CInt(odje + obj.Location.X + (obj.Size.Width / 2)), mojY, 5000)
    End Sub
    Private Sub tipshowtbc2(ByVal obj As Control, ByVal tekst As String, Optional ByVal PodzielSlowa As Boolean = True)
        Dim tekst3 As String = tekst
        Dim slowa() As String
        Dim slowo As String
        Dim odje As Integer
        Dim odje2 As Integer
        If PodzielSlowa Then
            tekst3 = tekst.Replace(vbCr, " ").Replace(vbLf, " ").Replace("  ", " ")
            slowa = tekst3.Split(" "c)
            tekst3 = ""
            For Each slowo In slowa
                If Not String.IsNullOrEmpty(slowo.Trim) Then
                    tekst3 = tekst3 & slowo & Wspolne_GETIT.NewLine(1)
                End If
            Next
        End If

        odje = 0
        odje2 = 0

        If obj.Parent.GetType().ToString() = "System.Windows.Forms.GroupBox" Then
            odje = obj.Parent.Location.X
            odje2 = obj.Parent.Location.Y
        End If

        If obj.Parent.GetType().ToString() = "System.Windows.Forms.Panel" Then
            odje = obj.Parent.Location.X
            odje2 = obj.Parent.Location.Y
        End If

        ' Same placement as tipshowtbc without the tall-control case, shown on tbc2.
        ToolTip1.Show(tekst3, tbc2, CInt(odje + obj.Location.X + (obj.Size.Width / 2)), CInt(odje2 + obj.Location.Y + 1.5 * obj.Size.Height), 1)
        ToolTip1.Show(tekst3, tbc2, CInt(odje + obj.Location.X + (obj.Size.Width / 2)), CInt(odje2 + obj.Location.Y + 1.5 * obj.Size.Height), 5000)
    End Sub

    Public Sub tipshowtbc3(ByVal obj As Control, ByVal tekst As String, Optional ByVal PodzielSlowa As Boolean = True)
        Dim tekst3 As String = tekst
        Dim slowa() As String
        Dim slowo As String
        Dim odje As Integer
        Dim odje2 As Integer
        If PodzielSlowa Then
            tekst3 = tekst.Replace(vbCr, " ").Replace(vbLf, " ").Replace("  ", " ")
            slowa = tekst3.Split(" "c)
            tekst3 = ""
            For Each slowo In slowa
                If Not String.IsNullOrEmpty(slowo.Trim) Then
                    tekst3 = tekst3 & slowo & Wspolne_GETIT.NewLine(1)
                End If
            Next
        End If

        odje = 0
        odje2 = 0

        If obj.Parent.GetType().ToString() = "System.Windows.Forms.GroupBox" Then
            odje = obj.Parent.Location.X
            odje2 = obj.Parent.Location.Y
        End If

        If obj.Parent.GetType().ToString() = "System.Windows.Forms.Panel" Then
            odje = obj.Parent.Location.X
            odje2 = obj.Parent.Location.Y
        End If

        ' Public version of tipshowtbc2 that draws on tbc3.
        ToolTip1.Show(tekst3, tbc3, CInt(odje + obj.Location.X + (obj.Size.Width / 2)), CInt(odje2 + obj.Location.Y + 1.5 * obj.Size.Height), 1)
        ToolTip1.Show(tekst3, tbc3, CInt(odje + obj.Location.X + (obj.Size.Width / 2)), CInt(odje2 + obj.Location.Y + 1.5 * obj.Size.Height), 5000)
    End Sub
#End Region '/// inne

    ''' <summary>
    ''' Shows the login dialog modally with licNazwa in its license box, then disposes it; if
    ''' bLoginOk is False the application ends, otherwise this form is activated.
    ''' </summary>
    Private Sub check_login()
        Dim bl As New login_check
        bl.LicenseBox.Text = licNazwa
        bl.ShowDialog(Me)
        bl.Dispose()
        If Not bLoginOk Then End
        Activate()
    End Sub

End Class
