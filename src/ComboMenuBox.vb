''' <summary>
''' Turns a LinkLabel into a drop-down: a click shows a context menu just below the label, and each
''' menu item keeps an integer id in its Tag. Init stores the label, hooks the click and calls
''' Czysc, which empties the menu and, when zDowolnym is set, adds the tekstDowolny item with id -2.
''' The array overload of Dodaj numbers items from pierwszeId (two items from 5 get 5 and 6), then
''' selects wybraneId. A menu click selects the item, copies its text to the label and raises the
''' registered event. An unknown id clears the selection, so WybraneId reads -1.
''' </summary>
Public Class ComboMenuBox
    Private link As LinkLabel
    Private zDowolnym As Boolean
    Private tekstDowolny As String
    Private wybrany As ToolStripItem
    Friend ReadOnly menu As New ContextMenuStrip
    Private Event PoZmianieWyboru As Action
    Public ReadOnly Property Zainicjowany As Boolean

    Public Function Init(link As LinkLabel, zDowolnym As Boolean, tekstDowolny As String, zBrak As Boolean, tekstBrak As String, flaga As Boolean) As Boolean
        Me.link = link
        Me.zDowolnym = zDowolnym
        Me.tekstDowolny = tekstDowolny
        AddHandler link.Click, Sub() menu.Show(link, 0, link.Height)
        _Zainicjowany = True
        Czysc()
        Return True
    End Function

    Public Sub Czysc()
        menu.Items.Clear()
        wybrany = Nothing
        If zDowolnym Then Dodaj(tekstDowolny, -2, True, Nothing, "")
    End Sub

    ' Pozycje dostają kolejne id od pierwszeId
    Public Function Dodaj(pozycje As String(), pierwszeId As Integer, wybraneId As Integer) As Boolean
        For i As Integer = 0 To pozycje.Length - 1
            Dodaj(pozycje(i), pierwszeId + i, True, Nothing, "")
        Next
        WybierzOpcjeID(wybraneId)
        Return True
    End Function

    Public Sub Dodaj(tekst As String, id As Integer, flaga As Boolean, o As Object, s As String)
        menu.Items.Add(tekst, Nothing, AddressOf Klik).Tag = id
    End Sub

    Public Sub WybierzOpcjeID(id As Integer)
        wybrany = menu.Items.Cast(Of ToolStripItem).FirstOrDefault(Function(o) CInt(o.Tag) = id)
        If wybrany IsNot Nothing AndAlso link IsNot Nothing Then link.Text = wybrany.Text
    End Sub

    Public Sub WybierzDowolny()
        WybierzOpcjeID(-2)
    End Sub

    Private Sub Klik(sender As Object, e As EventArgs)
        WybierzOpcjeID(sender.Tag)
        RaiseEvent PoZmianieWyboru()
    End Sub

    Public Sub DodajUruchomienieProceduryPoZmianieWyboru(p As Action)
        AddHandler PoZmianieWyboru, p
    End Sub

    Public ReadOnly Property WybraneId As Integer
        Get
            Return If(wybrany Is Nothing, -1, CInt(wybrany.Tag))
        End Get
    End Property

    Public ReadOnly Property WybranaOpcjaDowolny As Boolean
        Get
            Return WybraneId = -2
        End Get
    End Property

    Public ReadOnly Property CzekaNaWybor As Boolean
        Get
            Return wybrany Is Nothing
        End Get
    End Property
End Class
