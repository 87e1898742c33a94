' Stand-in for Crystal Reports RDC (COM library CRAXDRT): plain objects with only the members CynoZa calls.
' It reads and renders no .rpt; SaveAs copies the opened file. Collections index from 1.

Public Enum CROpenReportMethod
    crOpenReportByTempCopy
End Enum
Public Enum CRReportFileFormat
    cr80FileFormat
End Enum
Public Enum CRObjectKind
    crFieldObject = 1
    crTextObject
    crLineObject
    crBoxObject
    crSubreportObject
End Enum
Public Enum CRDatabaseType
    crStandardDatabase
End Enum
Public Enum CRLinkJoinType
    crJTEqual
End Enum
Public Enum CRLinkLookUpType
    crLookupParallelTables
End Enum
Public Enum CRFieldValueType
    crNumberField
    crBooleanField
    crStringField
End Enum
Public Enum CRAlignment
    crDefaultAlign
    crLeftAlign
    crHorCenterAlign
End Enum
Public Enum CRLineStyle
    crLSNoLine
    crLSSingleLine
End Enum
Public Enum CRAreaKind
    crGroupHeader = 1
    crDetail
    crGroupFooter
End Enum

''' <summary>Base of the collections: 1-based Item, by position or by name.</summary>
Public Class Zbior(Of T)
    Implements IEnumerable
    Protected ReadOnly Lista As New List(Of T)
    Public ReadOnly Property Count As Integer
        Get
            Return Lista.Count
        End Get
    End Property
    Default Public ReadOnly Property Item(indeks As Object) As T
        Get
            Return Lista(Pozycja(indeks))
        End Get
    End Property
    Public Sub Delete(indeks As Object)
        Lista.RemoveAt(Pozycja(indeks))
    End Sub
    Protected Overridable Function Nazwa(el As T) As String
        Return CObj(el).Name
    End Function
    Private Function Pozycja(indeks As Object) As Integer
        If TypeOf indeks Is String Then Return Lista.FindIndex(Function(el) Nazwa(el) = indeks)
        Return CInt(indeks) - 1
    End Function
    Friend Function Dodaj(Of E As T)(el As E) As E
        Lista.Add(el)
        Return el
    End Function
    Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
        Return Lista.GetEnumerator()
    End Function
End Class

Public Class Application
    Public Function OpenReport(sciezka As String, Optional metoda As CROpenReportMethod = 0) As Report
        ' The open method is ignored and the path is only kept for SaveAs, so Areas, Database and
        ' the field collections start empty, whereas RDC fills them from the opened report.
        Return New Report With {.Application = Me, .Plik = sciezka}
    End Function
    Public Function NewReport() As Report
        Return New Report With {.Application = Me}
    End Function
    ''' <summary>
    ''' Empty body: nothing is logged on here, while RDC logs on to the given server through the
    ''' named DLL.
    ''' </summary>
    Public Sub LogOnServerEx(dll As String, serwer As String, Optional baza As Object = Nothing, Optional uzytkownik As Object = Nothing, Optional haslo As Object = Nothing, Optional typ As Object = Nothing, Optional polaczenie As Object = Nothing)
    End Sub
End Class

Public Class Report
    Friend Plik As String
    Public Property Application As Application
    Public ReadOnly Property Areas As New Areas
    Public ReadOnly Property Database As New Database
    Public ReadOnly Property ParameterFields As New ParameterFieldDefinitions
    Public ReadOnly Property FormulaFields As New FormulaFieldDefinitions
    Public Property RecordSelectionFormula As String = ""
    Public Sub SaveAs(sciezka As String, format As CRReportFileFormat)
        ' The format and any changes made through the object model are ignored, whereas RDC writes
        ' the report as edited. A report from NewReport has no Plik, and File.Copy then throws
        ' ArgumentNullException.
        IO.File.Copy(Plik, sciezka, True)
    End Sub
    ''' <summary>
    ''' Empty body here; RDC drops the data saved with the report.
    ''' </summary>
    Public Sub DiscardSavedData()
    End Sub
End Class

Public Class Areas
    Inherits Zbior(Of Area)
    ''' <summary>An area asked for by name is added if missing.</summary>
    Default Public Overloads ReadOnly Property Item(nazwa As String) As Area
        Get
            If Not Lista.Exists(Function(a) a.Name = nazwa) Then Lista.Add(New Area With {.Name = nazwa})
            Return Lista.Find(Function(a) a.Name = nazwa)
        End Get
    End Property
End Class

Public Class Area
    Public Property Name As String
    Public Property Kind As CRAreaKind
    Public ReadOnly Property Sections As New Sections
End Class

Public Class Sections
    Inherits Zbior(Of Section)
    ''' <summary>Adds after the section at indeks (at the end without it); Number follows the position.</summary>
    Public Function Add(Optional indeks As Integer = -1) As Section
        Dim s As New Section
        Lista.Insert(If(indeks < 0 OrElse indeks > Count, Count, indeks), s)
        Numeruj()
        Return s
    End Function
    Public Overloads Sub Delete(indeks As Object)
        MyBase.Delete(indeks)
        Numeruj()
    End Sub
    Private Sub Numeruj()
        For i As Integer = 0 To Count - 1
            Lista(i).Number = i + 1
        Next
    End Sub
End Class

Public Class Section
    Private ReadOnly Warunki As New Dictionary(Of String, String)
    Public Property Name As String
    Public Property Number As Integer
    Public Property Height As Integer
    Public Property MinimumHeight As Integer
    Public Property Suppress As Boolean
    Public Property SuppressIfBlank As Boolean
    Public Property UnderlaySection As Boolean
    Public Property KeepTogether As Boolean
    Public Property PrintAtBottomOfPage As Boolean
    Public Property NewPageAfter As Boolean
    Public Property NewPageBefore As Boolean
    Public ReadOnly Property ReportObjects As New ReportObjects
    Public Property ConditionFormula(nazwa As String) As String
        Get
            Return If(Warunki.ContainsKey(nazwa), Warunki(nazwa), "")
        End Get
        Set(value As String)
            Warunki(nazwa) = value
        End Set
    End Property
    Public Function AddFieldObject(pole As String, left As Integer, top As Integer) As FieldObject
        ' pole is dropped, so the object is bound to no field, unlike RDC, which binds the new
        ' field object to the named field.
        Return ReportObjects.Dodaj(New FieldObject With {.Kind = CRObjectKind.crFieldObject, .Left = left, .Top = top})
    End Function
    Public Function AddTextObject(tekst As String, left As Integer, top As Integer) As TextObject
        Return ReportObjects.Dodaj(New TextObject With {.Kind = CRObjectKind.crTextObject, .Text = tekst, .Left = left, .Top = top})
    End Function
    Public Function AddLineObject(left As Integer, top As Integer, right As Integer, bottom As Integer) As LineObject
        Return ReportObjects.Dodaj(New LineObject With {.Kind = CRObjectKind.crLineObject, .Left = left, .Top = top, .Width = right - left, .Height = bottom - top})
    End Function
    Public Function ImportSubreport(plik As String, left As Integer, top As Integer) As SubreportObject
        ' The file is not read: only its name without extension is kept, and OpenSubreport gives
        ' an empty Report, whereas RDC imports the report in the file as the subreport.
        Return ReportObjects.Dodaj(New SubreportObject With {.Kind = CRObjectKind.crSubreportObject, .SubreportName = IO.Path.GetFileNameWithoutExtension(plik), .Left = left, .Top = top})
    End Function
    Public Sub DeleteObject(indeks As Object)
        ReportObjects.Delete(indeks)
    End Sub
End Class

Public Class ReportObjects
    Inherits Zbior(Of IReportObject)
End Class

Public Class IReportObject
    Private ReadOnly Warunki As New Dictionary(Of String, String)
    Public Property Name As String
    Public Property Kind As CRObjectKind
    Public Property Suppress As Boolean
    Public Property Top As Integer
    Public Property Left As Integer
    Public Property Width As Integer
    Public Property Height As Integer
    Public Property ConditionFormula(nazwa As String) As String
        Get
            Return If(Warunki.ContainsKey(nazwa), Warunki(nazwa), "")
        End Get
        Set(value As String)
            Warunki(nazwa) = value
        End Set
    End Property
End Class

Public Class StdFont
    Public Property Name As String
    Public Property Size As Decimal
    Public Property Bold As Boolean
    Public Property Italic As Boolean
    Public Property Underline As Boolean
    Public Property Charset As Short
    Public Property Weight As Short
End Class

Public Class FieldObject
    Inherits IReportObject
    Public ReadOnly Property Font As New StdFont
    Public Property HorAlignment As CRAlignment
    Public Property CanGrow As Boolean
    Public Property MaxNumberOfLines As Integer
    Public Property TextColor As Integer
    Public Property BackColor As Integer
    Public Property LeftIndent As Integer
    Public Property LineSpacing As Double
    Public Property LineSpacingType As Integer
    Public Property TextFormat As Integer
    Public Property HasDropShadow As Boolean
    Public Sub SetLineSpacing(odstep As Double, rodzaj As Integer)
        LineSpacing = odstep
        LineSpacingType = rodzaj
    End Sub
End Class

Public Class TextObject
    Inherits IReportObject
    Public ReadOnly Property Font As New StdFont
    Public Property Text As String
    Public Property HorAlignment As CRAlignment
    Public Property CanGrow As Boolean
    Public Property TextColor As Integer
    Public Sub SetText(tekst As String)
        Text = tekst
    End Sub
End Class

Public Class BoxObject
    Inherits IReportObject
    Public Property Bottom As Integer
End Class

Public Class LineObject
    Inherits IReportObject
    Public Property ExtendToBottomOfSection As Boolean
    Public Property LineStyle As CRLineStyle
    Public Property LineColor As Integer
    Public Property LineThickness As Integer
End Class

Public Class SubreportObject
    Inherits IReportObject
    Private ReadOnly Podraport As New Report
    Public Property SubreportName As String
    Public ReadOnly Property Links As New TableLinks
    Public Property CanGrow As Boolean
    Public Property CloseAtPageBreak As Boolean
    Public Property KeepTogether As Boolean
    Public Property BorderColor As Integer
    Public Property LeftLineStyle As CRLineStyle
    Public Property RightLineStyle As CRLineStyle
    Public Property TopLineStyle As CRLineStyle
    Public Property BottomLineStyle As CRLineStyle
    Public Function OpenSubreport() As Report
        Return Podraport
    End Function
End Class

Public Class Database
    Public ReadOnly Property Tables As New DatabaseTables
    Public ReadOnly Property Links As New TableLinks
End Class

Public Class DatabaseTables
    Inherits Zbior(Of DatabaseTable)
    Public Function Add(nazwa As String, Optional p1 As Object = Nothing, Optional p2 As Object = Nothing, Optional p3 As Object = Nothing, Optional p4 As Object = Nothing, Optional p5 As Object = Nothing, Optional p6 As Object = Nothing, Optional p7 As Object = Nothing, Optional p8 As Object = Nothing, Optional p9 As Object = Nothing) As DatabaseTable
        ' Only the first argument is kept, as Name; the further arguments, which RDC uses for the
        ' table's location and connection, are ignored.
        Return Dodaj(New DatabaseTable With {.Name = nazwa})
    End Function
End Class

Public Class DatabaseTable
    Public Property Name As String
    Public ReadOnly Property Fields As New DatabaseFieldDefinitions
    ''' <summary>No server is reached; the table counts as connected.</summary>
    Public Function TestConnectivity() As Boolean
        Return True
    End Function
End Class

Public Class DatabaseFieldDefinitions
    Inherits Zbior(Of DatabaseFieldDefinition)
    Public Function GetItemByName(nazwa As String) As DatabaseFieldDefinition
        Return Lista.Find(Function(f) f.Name = nazwa)
    End Function
End Class

Public Class DatabaseFieldDefinition
    Public Property Name As String
End Class

''' <summary>Keeps the arguments of each Add.</summary>
Public Class TableLinks
    Inherits Zbior(Of Object())
    Public Sub Add(ParamArray argumenty() As Object)
        Lista.Add(argumenty)
    End Sub
End Class

Public Class ParameterFieldDefinitions
    Inherits Zbior(Of ParameterFieldDefinition)
    Public Function Add(nazwa As String, typ As CRFieldValueType) As ParameterFieldDefinition
        Return Dodaj(New ParameterFieldDefinition With {.ParameterFieldName = nazwa})
    End Function
    Protected Overrides Function Nazwa(el As ParameterFieldDefinition) As String
        Return el.ParameterFieldName
    End Function
End Class

Public Class ParameterFieldDefinition
    Public Property ParameterFieldName As String
    Public Property DefaultValue As Object
    Public Property EnableRangeLimit As Boolean
    Public Property EnableNullValue As Boolean
    Public Property MinimumValue As Object
    Public Property MaximumValue As Object
    Public Sub SetDefaultValue(wartosc As Object, Optional typ As CRFieldValueType = 0)
        DefaultValue = wartosc
    End Sub
End Class

Public Class FormulaFieldDefinitions
    Inherits Zbior(Of FormulaFieldDefinition)
    Public Function Add(nazwa As String, tekst As String) As FormulaFieldDefinition
        Return Dodaj(New FormulaFieldDefinition With {.FormulaFieldName = nazwa, .Text = tekst})
    End Function
    Protected Overrides Function Nazwa(el As FormulaFieldDefinition) As String
        Return el.FormulaFieldName
    End Function
End Class

Public Class FormulaFieldDefinition
    Public Property FormulaFieldName As String
    Public Property Text As String
End Class
