''' <summary>
''' iCol 2 means the grid has both iBlad and Wiadomość, which are then coloured as in
''' Form1.DVGridLogKoloruj.
''' </summary>
Public Class fm_grid_zoom

    Public iCol As Integer = 0
    Public WielkoscOkna As FormWindowState = FormWindowState.Maximized

    Private Sub fm_grid_zoom_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.WindowState = WielkoscOkna
    End Sub

    Private Sub fm_grid_zoom_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        If iCol <> 2 Then Exit Sub
        For Each gr As DataGridViewRow In grid_log_zoom.Rows
            If Not IsDBNull(gr.Cells("iBlad").Value) Then
                If gr.Cells("iBlad").Value = 1 Then gr.Cells("Wiadomość").Style.BackColor = Color.LightPink
                If gr.Cells("iBlad").Value = 2 Then gr.Cells("Wiadomość").Style.BackColor = Color.LightYellow
            End If
        Next
    End Sub
End Class
