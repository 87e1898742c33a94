Imports System.Text.RegularExpressions

''' <summary>
''' SQL scripts for the companies, read from the scripts file (format in README).
''' </summary>
Public Class Skrypty_SQL
    Public Structure WlasnySkrypt
        Public id As Integer
        Public nazwa_skryptu As String
    End Structure
    Public tbl_wlasne_skrypty As New List(Of WlasnySkrypt)
    Private ReadOnly xSkrypty As XElement = <Skrypty/>

    ''' <summary>
    ''' plik Nothing gives an empty list.
    ''' </summary>
    Public Sub New(ByVal plik As String, ByVal ProgramNumer As Integer, ByVal b As Boolean, ByVal c As Object)
        If String.IsNullOrEmpty(plik) Then Exit Sub
        Try
            xSkrypty = XElement.Load(plik)
        Catch ex As Exception
            Wspolne_RALSAZA.blad("Błąd odczytu pliku skryptów SQL: " & plik, ex)
            Exit Sub
        End Try
        For Each s In xSkrypty.<Skrypt>
            tbl_wlasne_skrypty.Add(New WlasnySkrypt With {.id = CInt(s.@id), .nazwa_skryptu = s.@nazwa_skryptu})
        Next
    End Sub

    ''' <summary>
    ''' Name of the script's original or own version for that GT version (-1 = any); "" when none.
    ''' </summary>
    Public Function znajdz_wersje_skryptu(ByVal oryginalna As Boolean, ByVal wersjaGT As Integer, ByVal id As Integer) As String
        For Each w In xSkrypty.<Skrypt>.Where(Function(s) CInt(s.@id) = id).Elements(If(oryginalna, "Oryginalny", "Wlasny"))
            If wersjaGT = -1 OrElse (Val(w.@od) <= wersjaGT AndAlso wersjaGT <= Val(w.@do)) Then Return w.@nazwa
        Next
        Return ""
    End Function

    ''' <summary>
    ''' The batches of one script, split on the lines holding only GO.
    ''' </summary>
    Public Function CzytajSkrpytSQL(ByVal nazwa As String, ByVal b As Boolean) As String()
        Dim w = xSkrypty.<Skrypt>.Elements.FirstOrDefault(Function(x) x.@nazwa = nazwa)
        If w Is Nothing Then Return {}
        Return PodzielNaPaczki(w.Value)
    End Function

    ''' <summary>
    ''' The batches of a script text, split on the lines holding only GO.
    ''' </summary>
    Public Shared Function PodzielNaPaczki(ByVal tekst As String) As String()
        Return Regex.Split(tekst, "^\s*GO\s*$", RegexOptions.Multiline)
    End Function
End Class
