''' <summary>
''' Fills a ComboBox with text/number pairs, and setting DisplayMember to Key makes the box show
''' each pair's text.
''' </summary>
Public Class ComboBoxData
    Private ReadOnly cmb As ComboBox

    ' Wybrana wartość: cmb.SelectedItem.Value
    Public Sub New(cmb As ComboBox)
        Me.cmb = cmb
        cmb.DisplayMember = "Key"
    End Sub

    Public Sub Add(tekst As String, wartosc As Integer)
        cmb.Items.Add(New KeyValuePair(Of String, Integer)(tekst, wartosc))
    End Sub
End Class
