''' <summary>
''' Licence holder. Only the date provider is used; the licence state stays as Form1 sets it (demo).
''' </summary>
Public Class RALSAZALicense
    Public ReadOnly LicencjaDataProvider As New cDateTimeProvider

    Public Sub New(ByVal ProgramNumer As Integer, ByVal MinWersjaUprawenien As Integer, ByVal a As Object, ByVal b As Object, ByVal c As Integer, ByVal d As Boolean)
    End Sub
End Class
