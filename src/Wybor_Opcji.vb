''' <summary>
''' Turns a LinkLabel into a multi-choice list: the Init overloads chain from a SQL query to a
''' DataTable to an id/name array. They fill the ContextMenuStrip with check-on-click items tagged
''' with their ids, and they keep the menu open while items are clicked. The optional item with id
''' -2 checks or unchecks every item, and unchecking another item unchecks it. After each change,
''' PokazWybor sets the link text to tekstDowolny, to tytul when nothing is checked, to up to three
''' names joined by commas, or to a count such as "Wybrano: 5". Item(id) is True for any id while -2
''' is checked. ZaznaczID calls PokazWybor, which writes to link, so Init must run first.
''' </summary>
Public Class Wybor_Opcji
    Public Structure StrDaneOpcjiPozycje
        Public Id As Integer
        Public Nazwa As String
    End Structure

    Private link As LinkLabel
    Private tytul As String
    Private tekstDowolny As String
    Friend ReadOnly menu As New ContextMenuStrip
    Private Event PoKliknieciu As Action
    Public ReadOnly Property Zainicjowany As Boolean

    Public Function Init(link As LinkLabel, tytul As String, dt As DataTable, kolId As String, kolNazwa As String, zDowolnym As Boolean, tekstDowolny As String, flaga As Boolean, tt As ToolTip, flaga2 As Boolean) As Boolean
        Return Init(link, tytul, dt.Rows.Cast(Of DataRow).Select(Function(r) New StrDaneOpcjiPozycje With {.Id = r(kolId), .Nazwa = r(kolNazwa).ToString}).ToArray, zDowolnym, tekstDowolny)
    End Function

    ' Zapytanie zwraca id i nazwę (kolumny 0 i 1)
    Public Function Init(link As LinkLabel, tytul As String, cn As SqlClient.SqlConnection, sql As String, uruchom As Boolean, zDowolnym As Boolean, tekstDowolny As String, flaga As Boolean, tt As ToolTip, o As Object, flaga2 As Boolean) As Boolean
        Dim dt As New DataTable
        Return Wspolne_RALSAZA.sql_Select(cn, uruchom, dt, sql, "Błąd odczytu listy do wyboru: " & tytul) AndAlso Init(link, tytul, dt, dt.Columns(0).ColumnName, dt.Columns(1).ColumnName, zDowolnym, tekstDowolny, flaga, tt, flaga2)
    End Function

    ' Pozycja "dowolny" ma id -2
    Public Function Init(link As LinkLabel, tytul As String, pozycje As StrDaneOpcjiPozycje(), zDowolnym As Boolean, tekstDowolny As String) As Boolean
        Me.link = link
        Me.tytul = tytul
        Me.tekstDowolny = tekstDowolny
        If zDowolnym Then Dodaj(-2, tekstDowolny)
        For Each p As StrDaneOpcjiPozycje In pozycje
            Dodaj(p.Id, p.Nazwa)
        Next
        AddHandler link.Click, AddressOf Pokaz
        AddHandler menu.Closing, Sub(s, e) e.Cancel = e.CloseReason = ToolStripDropDownCloseReason.ItemClicked
        _Zainicjowany = True
        PokazWybor()
        Return True
    End Function

    Private Sub Dodaj(id As Integer, nazwa As String)
        menu.Items.Add(New ToolStripMenuItem(nazwa, Nothing, AddressOf Klik) With {.Tag = id, .CheckOnClick = True})
    End Sub

    Private Sub Pokaz(sender As Object, e As EventArgs)
        menu.Show(link, 0, link.Height)
    End Sub

    ' "dowolny" zaznacza/odznacza wszystkie, odznaczenie pozycji odznacza "dowolny"
    Private Sub Klik(sender As Object, e As EventArgs)
        If sender.Tag = -2 Then
            ZaznaczID(-1, sender.Checked)
        ElseIf Not sender.Checked Then
            ZaznaczID(-2, False)
        End If
        PokazWybor()
        RaiseEvent PoKliknieciu()
    End Sub

    ' id = -1: wszystkie pozycje
    Public Sub ZaznaczID(id As Integer, stan As Boolean)
        For Each o As ToolStripMenuItem In menu.Items
            If id = -1 OrElse CInt(o.Tag) = id Then o.Checked = stan
        Next
        PokazWybor()
    End Sub

    Public Sub ZaznaczID(ids As Integer())
        For Each o As ToolStripMenuItem In menu.Items
            o.Checked = ids.Contains(CInt(o.Tag))
        Next
        PokazWybor()
    End Sub

    Private Sub PokazWybor()
        Dim z As String() = menu.Items.Cast(Of ToolStripMenuItem).Where(Function(o) o.Checked).Select(Function(o) o.Text).ToArray
        link.Text = If(IsDowolneChecked, tekstDowolny, If(z.Length = 0, tytul, If(z.Length > 3, "Wybrano: " & z.Length, String.Join(", ", z))))
    End Sub

    Public ReadOnly Property ZaznaczoneID As Integer()
        Get
            Return menu.Items.Cast(Of ToolStripMenuItem).Where(Function(o) o.Checked).Select(Function(o) CInt(o.Tag)).ToArray
        End Get
    End Property

    Public ReadOnly Property ZaznaczoneIdSQLStr As String
        Get
            Return String.Join(",", ZaznaczoneID)
        End Get
    End Property

    Public ReadOnly Property IsDowolneChecked As Boolean
        Get
            Return ZaznaczoneID.Contains(-2)
        End Get
    End Property

    Default Public ReadOnly Property Item(id As Integer) As Boolean
        Get
            Return IsDowolneChecked OrElse ZaznaczoneID.Contains(id)
        End Get
    End Property

    Public Sub DodajUruchomienieProceduryPoKliknieciu(p As Action)
        AddHandler PoKliknieciu, p
    End Sub

    Public Sub Zakoncz()
        If link IsNot Nothing Then RemoveHandler link.Click, AddressOf Pokaz
        menu.Close()
        _Zainicjowany = False
    End Sub
End Class
