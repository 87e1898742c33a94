''' <summary>
''' Shows DLocal with a WybierzRekord tick column (added, False, when missing); only OK sets
''' WynikOK, and DLocal then holds the ticks.
''' </summary>
Public Class fm_WyborRekordow

    Public DLocal As DataTable
    Public WynikOK As Boolean = False

    Private Sub fm_WyborRekordow_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        If Not DLocal.Columns.Contains("WybierzRekord") Then
            Dim c As New DataColumn("WybierzRekord", GetType(Boolean)) With {.DefaultValue = False}
            DLocal.Columns.Add(c)
            c.SetOrdinal(0)
        End If
        grid_rekordy.DataSource = DLocal
        For Each col As DataGridViewColumn In grid_rekordy.Columns
            col.ReadOnly = col.Name <> "WybierzRekord"
        Next
        grid_rekordy.Columns("WybierzRekord").HeaderText = "Wybierz"
    End Sub

    Private Sub bt_ok_Click(sender As Object, e As EventArgs) Handles bt_ok.Click
        grid_rekordy.EndEdit()
        Me.BindingContext(DLocal).EndCurrentEdit()
        WynikOK = True
        Me.Close()
    End Sub
End Class
