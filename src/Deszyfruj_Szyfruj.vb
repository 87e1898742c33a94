Imports System.IO
Imports System.IO.Compression

''' <summary>
''' Reads the .trc file that trigger writes: bytes 247, 84, 82, the program number, then the XML as
''' raw DEFLATE.
''' </summary>
Public Class Deszyfruj_Szyfruj
    Private ReadOnly sPlik As String
    Private ReadOnly nProgram As Short

    Public Sub New(ByVal plik As String, ByVal ProgramNumer As Short, ByVal b As Boolean, ByVal c As Object)
        sPlik = plik
        nProgram = ProgramNumer
    End Sub

    ''' <summary>
    ''' 0 = OK, 1 = wrong header, 2 = other program number, 3 = read error.
    ''' </summary>
    Public Function DeszyfrujToString(ByRef tekst As String) As Integer
        Try
            Using f = File.OpenRead(sPlik)
                If f.ReadByte <> 247 OrElse f.ReadByte <> 84 OrElse f.ReadByte <> 82 Then Return 1
                If f.ReadByte <> nProgram Then Return 2
                Using r As New StreamReader(New DeflateStream(f, CompressionMode.Decompress))
                    tekst = r.ReadToEnd
                End Using
            End Using
            Return 0
        Catch ex As Exception
            Return 3
        End Try
    End Function
End Class
