' Builds each workbook in memory from four fixed sheets and turns it into readable text on SaveAs.
' Workbooks owns the open books, each Workbook its sheets, and each Worksheet its cells keyed by
' row and column. Range, Font and Interior write back into the sheet they were made from.
Imports System.Globalization
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

' STAND-IN for Microsoft Excel, the host program that ExcelData drives by late binding through
' CreateObject("Excel.Application"). Excel cannot be had here; these classes hold only the members
' ExcelData calls. They keep what ExcelData writes (cell values at their addresses, sheet names and
' visibility, hidden columns, colours, names, links, form controls, the chart's title, axes and
' series), and SaveAs writes the workbook as plain text a person can read, not as an Excel file.

<ProgId("Excel.Application")> _
Public Class Application
    Public Property Visible As Boolean
    Public Property ScreenUpdating As Boolean = True
    ''' <summary>
    ''' Always 16.0 here, whatever version Excel itself would report.
    ''' </summary>
    Public ReadOnly Property Version As String = "16.0"
    Public ReadOnly Property LanguageSettings As New LanguageSettings
    Public ReadOnly Property Windows As New Windows
    Public ReadOnly Property Workbooks As New Workbooks
    Public ReadOnly Property WorksheetFunction As New WorksheetFunction

    ''' <summary>
    ''' Closes every open workbook without saving.
    ''' </summary>
    Public Sub Quit()
        Workbooks.Open.Clear()
    End Sub
End Class

Public Class LanguageSettings
    ''' <summary>
    ''' Excel takes its languages from the machine, so every kind of language ID is the culture's.
    ''' </summary>
    Public Function LanguageID(ByVal id As Integer) As Integer
        Return CultureInfo.CurrentCulture.LCID
    End Function
End Class

''' <summary>
''' An instance started for automation shows no window.
''' </summary>
Public Class Windows
    Public ReadOnly Property Count As Integer = 0
End Class

Public Class Workbooks
    Friend Open As New List(Of Workbook)

    ''' <summary>
    ''' A new workbook from the template: a chart sheet with one embedded chart, then the summary,
    ''' parsed data and raw data sheets. A template that does not exist fails as Excel does.
    ''' </summary>
    Public Function Add(ByVal Template As String) As Workbook
        If Not File.Exists(Template) Then
            Throw New COMException("'" & Template & "' could not be found.", &H800A03EC)
        End If
        ' The template's contents are never read, so every book gets the same four sheets, whereas
        ' Excel copies the template's own sheets.
        Dim book As New Workbook(Me)
        Open.Add(book)
        Return book
    End Function
End Class

Public Class WorksheetFunction
    ''' <summary>
    ''' Turns a one-dimensional array into a column: n rows of one cell.
    ''' </summary>
    Public Function Transpose(ByVal values As Array) As Object(,)
        ' The column is zero-based here, while Excel's Transpose returns an array whose bounds
        ' start at 1.
        Dim column(values.Length - 1, 0) As Object
        For i As Integer = 0 To values.Length - 1
            column(i, 0) = values.GetValue(values.GetLowerBound(0) + i)
        Next
        Return column
    End Function
End Class

Public Class DocumentProperties
    Private mItems As New Dictionary(Of String, DocumentProperty)

    Public Function Item(ByVal name As String) As DocumentProperty
        If Not mItems.ContainsKey(name) Then mItems(name) = New DocumentProperty
        Return mItems(name)
    End Function

    Friend Function Text() As String
        Return String.Join(", ", mItems.Select(Function(kv) kv.Key & ": " & CStr(kv.Value.Value)))
    End Function
End Class

Public Class DocumentProperty
    Public Property Value As Object
End Class

Public Class Workbook
    Private mBooks As Workbooks
    Private mSheets As New List(Of Worksheet)
    Public ReadOnly Property BuiltInDocumentProperties As New DocumentProperties
    Public Property ActiveSheet As Worksheet

    Friend Sub New(ByVal books As Workbooks)
        mBooks = books
        For Each name As String In {"Chart", "Summary", "Parsed Data", "Raw Data"}
            mSheets.Add(New Worksheet(Me, name))
        Next
        mSheets(0).ChartObject = New ChartObject
        ActiveSheet = mSheets(0)
    End Sub

    ''' <summary>
    ''' A sheet by its number, counting from 1, or by its name.
    ''' </summary>
    Public ReadOnly Property Sheets(ByVal index As Object) As Worksheet
        Get
            ' Name lookup here is case-sensitive and a missing name throws
            ' InvalidOperationException, whereas Excel matches sheet names regardless of case.
            If TypeOf index Is String Then Return mSheets.First(Function(s) s.Name = CStr(index))
            Return mSheets(CInt(index) - 1)
        End Get
    End Property

    ''' <summary>
    ''' Writes the workbook as text: its properties, then each sheet with its visibility, hidden
    ''' columns, non-empty cells, names, links, form controls, colours and chart.
    ''' </summary>
    Public Sub SaveAs(ByVal Filename As String, Optional ByVal FileFormat As Object = Nothing)
        ' FileFormat is ignored here, whereas Excel uses it to choose the format of the saved
        ' file.
        Using w As New StreamWriter(Filename, False, System.Text.Encoding.UTF8)
            w.WriteLine("Workbook " & Path.GetFileName(Filename) & " (" & BuiltInDocumentProperties.Text() & ")")
            For Each s As Worksheet In mSheets
                s.Write(w, s Is ActiveSheet)
            Next
        End Using
    End Sub

    Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
        ' SaveChanges is ignored and nothing is written, whereas Excel saves the book first when
        ' it is True.
        mBooks.Open.Remove(Me)
    End Sub
End Class

Public Class Worksheet
    Private mBook As Workbook
    ' Cell values by row * 16384 + column, so they sort by row and then column.
    Private mCells As New SortedDictionary(Of Integer, Object)
    Friend HiddenColumns As New SortedSet(Of Integer)
    Friend Formats As New List(Of String)
    Friend ChartObject As ChartObject
    Private mProtected As Boolean
    Public Property Name As String
    ''' <summary>
    ''' -1 visible, 0 hidden, 2 very hidden.
    ''' </summary>
    Public Property Visible As Integer = -1
    Public ReadOnly Property Names As New Names
    Public ReadOnly Property Hyperlinks As New Hyperlinks
    Public ReadOnly Property GroupBoxes As New FormControls("Group box")
    Public ReadOnly Property Labels As New FormControls("Label")
    Public ReadOnly Property DropDowns As New FormControls("Drop-down")

    Friend Sub New(ByVal book As Workbook, ByVal sheetName As String)
        mBook = book
        Name = sheetName
    End Sub

    Friend Sub SetCell(ByVal row As Integer, ByVal column As Integer, ByVal value As Object)
        If value Is Nothing OrElse CStr(value) = "" Then
            mCells.Remove(row * 16384 + column)
        Else
            mCells(row * 16384 + column) = value
        End If
    End Sub

    Friend Function GetCell(ByVal row As Integer, ByVal column As Integer) As Object
        Dim value As Object = Nothing
        mCells.TryGetValue(row * 16384 + column, value)
        Return value
    End Function

    ''' <summary>
    ''' Assigning to a range sets its value.
    ''' </summary>
    Public Property Range(ByVal address As String) As Object
        Get
            Return New Range(Me, address)
        End Get
        Set(ByVal value As Object)
            Dim target As New Range(Me, address)
            target.Value = value
        End Set
    End Property

    Public Property Cells(ByVal row As Integer, ByVal column As Integer) As Object
        Get
            Return New Range(Me, ColumnName(column) & row)
        End Get
        Set(ByVal value As Object)
            SetCell(row, column, value)
        End Set
    End Property

    Public Function Columns(ByVal address As String) As Range
        Return New Range(Me, address)
    End Function

    Public Function ChartObjects(ByVal index As Integer) As ChartObject
        If index <> 1 OrElse ChartObject Is Nothing Then Throw New COMException("No chart object " & index)
        Return ChartObject
    End Function

    Public Sub [Select]()
        mBook.ActiveSheet = Me
    End Sub

    Public Sub Activate()
        mBook.ActiveSheet = Me
    End Sub

    Public Sub Protect(ByVal password As String)
        ' The password is ignored and later writes still succeed, whereas Excel rejects changes to
        ' locked cells of a protected sheet.
        mProtected = True
    End Sub

    Friend Shared Function ColumnName(ByVal column As Integer) As String
        Dim name As String = ""
        While column > 0
            name = ChrW(AscW("A"c) + (column - 1) Mod 26) & name
            column = (column - 1) \ 26
        End While
        Return name
    End Function

    Friend Sub Write(ByVal w As TextWriter, ByVal active As Boolean)
        w.WriteLine()
        w.WriteLine("Sheet """ & Name & """ " & If(Visible = -1, "visible", If(Visible = 2, "very hidden", "hidden")) & _
                    If(active, ", active", "") & If(mProtected, ", protected", ""))
        If HiddenColumns.Count > 0 Then w.WriteLine("  Hidden columns: " & String.Join(", ", HiddenColumns.Select(AddressOf ColumnName)))
        For Each kv As KeyValuePair(Of Integer, Object) In mCells
            w.WriteLine("  " & ColumnName(kv.Key Mod 16384) & (kv.Key \ 16384) & " = " & Convert.ToString(kv.Value, CultureInfo.InvariantCulture))
        Next
        For Each line As String In Names.Items.Concat(Hyperlinks.Items).Concat(GroupBoxes.Items).Concat(Labels.Items).Concat(DropDowns.Items).Concat(Formats)
            w.WriteLine("  " & line)
        Next
        If ChartObject IsNot Nothing Then ChartObject.Chart.Write(w)
    End Sub
End Class

Public Class Range
    Private mSheet As Worksheet
    Private mAddress As String
    Private mRow1, mColumn1, mRow2, mColumn2 As Integer

    ''' <summary>
    ''' An A1 address: a cell (B2), a block (A2:H101) or whole columns (E:E).
    ''' </summary>
    Friend Sub New(ByVal sheet As Worksheet, ByVal address As String)
        mSheet = sheet
        mAddress = address
        Dim m As Match = Regex.Match(address.ToUpperInvariant(), "^\$?([A-Z]+)\$?(\d*)(?::\$?([A-Z]+)\$?(\d*))?$")
        If Not m.Success Then Throw New COMException("Invalid range " & address)
        mColumn1 = ColumnNumber(m.Groups(1).Value)
        mColumn2 = If(m.Groups(3).Success, ColumnNumber(m.Groups(3).Value), mColumn1)
        mRow1 = If(m.Groups(2).Value = "", 1, CInt(m.Groups(2).Value))
        mRow2 = If(m.Groups(2).Value = "", 1048576, If(m.Groups(4).Success, CInt(m.Groups(4).Value), mRow1))
    End Sub

    Private Shared Function ColumnNumber(ByVal letters As String) As Integer
        Dim n As Integer = 0
        For Each c As Char In letters
            n = n * 26 + AscW(c) - AscW("A"c) + 1
        Next
        Return n
    End Function

    Friend ReadOnly Property Address As String
        Get
            Return mAddress
        End Get
    End Property

    ''' <summary>
    ''' A two-dimensional array fills the range row by row, a one-dimensional one its first row;
    ''' values past the range are left out. Any other value goes into every cell.
    ''' </summary>
    Public WriteOnly Property Value As Object
        Set(ByVal v As Object)
            Dim values As Array = TryCast(v, Array)
            For r As Integer = mRow1 To mRow2
                For c As Integer = mColumn1 To mColumn2
                    If values Is Nothing Then
                        mSheet.SetCell(r, c, v)
                    ElseIf values.Rank = 2 Then
                        If r - mRow1 < values.GetLength(0) And c - mColumn1 < values.GetLength(1) Then
                            mSheet.SetCell(r, c, values.GetValue(values.GetLowerBound(0) + r - mRow1, values.GetLowerBound(1) + c - mColumn1))
                        End If
                    ElseIf r = mRow1 And c - mColumn1 < values.Length Then
                        mSheet.SetCell(r, c, values.GetValue(values.GetLowerBound(0) + c - mColumn1))
                    End If
                Next
            Next
        End Set
    End Property

    Public ReadOnly Property Font As Font
        Get
            Return New Font(mSheet, mAddress)
        End Get
    End Property

    Public ReadOnly Property Interior As Interior
        Get
            Return New Interior(mSheet, mAddress)
        End Get
    End Property

    Public ReadOnly Property EntireColumn As Range
        Get
            Return New Range(mSheet, Worksheet.ColumnName(mColumn1) & ":" & Worksheet.ColumnName(mColumn2))
        End Get
    End Property

    Public WriteOnly Property Hidden As Boolean
        Set(ByVal value As Boolean)
            For c As Integer = mColumn1 To mColumn2
                If value Then mSheet.HiddenColumns.Add(c) Else mSheet.HiddenColumns.Remove(c)
            Next
        End Set
    End Property

    ''' <summary>
    ''' Copies the first row down the range; relative row numbers in a formula move with it.
    ''' </summary>
    Public Sub FillDown()
        For r As Integer = mRow1 + 1 To mRow2
            For c As Integer = mColumn1 To mColumn2
                Dim top As Object = mSheet.GetCell(mRow1, c)
                Dim offset As Integer = r - mRow1
                If TypeOf top Is String AndAlso CStr(top).StartsWith("=") Then
                    top = Regex.Replace(CStr(top), "(\$?[A-Z]+)(\$?)(\d+)", _
                        Function(m) m.Groups(1).Value & m.Groups(2).Value & If(m.Groups(2).Value = "$", CInt(m.Groups(3).Value), CInt(m.Groups(3).Value) + offset))
                End If
                mSheet.SetCell(r, c, top)
            Next
        Next
    End Sub
End Class

''' <summary>
''' Font of a range (its colour is kept by the sheet) or of an axis title.
''' </summary>
Public Class Font
    Private mSheet As Worksheet
    Private mAddress As String
    Private mColorIndex As Integer
    Public Property Name As String
    Public Property Size As Single
    Public Property Bold As Boolean

    Friend Sub New(ByVal sheet As Worksheet, ByVal address As String)
        mSheet = sheet
        mAddress = address
    End Sub

    Public Property ColorIndex As Integer
        Get
            Return mColorIndex
        End Get
        Set(ByVal value As Integer)
            mColorIndex = value
            If mSheet IsNot Nothing Then mSheet.Formats.Add(mAddress & " font colour " & value)
        End Set
    End Property
End Class

Public Class Interior
    Private mSheet As Worksheet
    Private mAddress As String

    Friend Sub New(ByVal sheet As Worksheet, ByVal address As String)
        mSheet = sheet
        mAddress = address
    End Sub

    Public WriteOnly Property ColorIndex As Integer
        Set(ByVal value As Integer)
            mSheet.Formats.Add(mAddress & " background colour " & value)
        End Set
    End Property
End Class

Public Class Names
    Friend Items As New List(Of String)

    Public Sub Add(ByVal Name As String, ByVal RefersTo As String)
        Items.Add("Name " & Name & " refers to " & RefersTo)
    End Sub
End Class

Public Class Hyperlinks
    Friend Items As New List(Of String)

    Public Sub Add(ByVal Anchor As Range, ByVal Address As String, ByVal SubAddress As String)
        Items.Add("Link at " & Anchor.Address & " to " & Address & SubAddress)
    End Sub
End Class

''' <summary>
''' The group boxes, labels or drop-downs of a sheet.
''' </summary>
Public Class FormControls
    Private mKind As String
    Private mControls As New List(Of FormControl)

    Friend Sub New(ByVal kind As String)
        mKind = kind
    End Sub

    ''' <summary>
    ''' Position and size are ignored here, whereas Excel places the control by them.
    ''' </summary>
    Public Function Add(ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single) As FormControl
        Dim control As New FormControl
        mControls.Add(control)
        Return control
    End Function

    Friend Function Items() As IEnumerable(Of String)
        Return mControls.Select(Function(c) mKind & " """ & c.Characters.Text & """" & _
            If(c.LinkedCell Is Nothing, "", " linked to " & c.LinkedCell & ", listing " & c.ListFillRange & " in " & c.DropDownLines & " lines"))
    End Function
End Class

Public Class FormControl
    Public ReadOnly Property Characters As New Characters
    Public Property ListFillRange As String
    Public Property LinkedCell As String
    Public Property DropDownLines As Integer
End Class

Public Class Characters
    Public Property Text As String
End Class

Public Class ChartObject
    Public ReadOnly Property Chart As New Chart

    ''' <summary>
    ''' The body is empty here, whereas Excel makes the chart active.
    ''' </summary>
    Public Sub Activate()
    End Sub
End Class

Public Class Chart
    Private mSeries As New SeriesCollection
    Private mAxes As New SortedDictionary(Of Integer, Axis)
    Public ReadOnly Property ChartTitle As New ChartTitle
    Public ReadOnly Property PlotArea As New PlotArea
    Public ReadOnly Property Shapes As New Shapes

    ''' <summary>
    ''' The series collection, or the series at a number counting from 1, added when the chart
    ''' does not have it yet.
    ''' </summary>
    Public Function SeriesCollection(Optional ByVal index As Object = Nothing) As Object
        If index Is Nothing Then Return mSeries
        ' Missing series are added here, whereas Excel raises an error for a number past the
        ' collection's count.
        While mSeries.Items.Count < CInt(index)
            mSeries.Items.Add(New Series)
        End While
        Return mSeries.Items(CInt(index) - 1)
    End Function

    ''' <summary>
    ''' An axis by its type (1 category, 2 value) and group (1 primary, 2 secondary).
    ''' </summary>
    Public Function Axes(ByVal type As Integer, ByVal group As Integer) As Axis
        ' A missing axis is created here, whereas Excel raises an error for an axis the chart does
        ' not have.
        If Not mAxes.ContainsKey(type * 10 + group) Then mAxes(type * 10 + group) = New Axis
        Return mAxes(type * 10 + group)
    End Function

    Friend Sub Write(ByVal w As TextWriter)
        w.WriteLine("  Chart title: " & Replace(ChartTitle.Characters.Text, vbLf, " / "))
        For Each s As Shape In Shapes.Items
            w.WriteLine("  Text box: " & s.TextFrame.Characters.Text)
        Next
        For Each kv As KeyValuePair(Of Integer, Axis) In mAxes
            w.WriteLine("  Axis " & (kv.Key \ 10) & "," & (kv.Key Mod 10) & ": " & _
                If(kv.Value.Deleted, "deleted", kv.Value.AxisTitle.Caption & If(kv.Value.MaximumScale > kv.Value.MinimumScale, " from " & kv.Value.MinimumScale & " to " & kv.Value.MaximumScale, "")))
        Next
        For i As Integer = 0 To mSeries.Items.Count - 1
            With mSeries.Items(i)
                w.WriteLine("  Series " & (i + 1) & " """ & .Name & """: time " & .XValues & ", values " & .Values)
            End With
        Next
    End Sub
End Class

Public Class SeriesCollection
    Friend Items As New List(Of Series)

    Public ReadOnly Property Count As Integer
        Get
            Return Items.Count
        End Get
    End Property
End Class

Public Class Series
    Public Property XValues As String
    Public Property Values As String
    Public Property Name As String
    Public ReadOnly Property Border As New Border
    Public Property MarkerStyle As Integer
End Class

Public Class Border
    Public Property ColorIndex As Integer
    Public Property Weight As Integer
End Class

Public Class ChartTitle
    Public ReadOnly Property Characters As New Characters
    Public Property Position As Integer
    Public Property Top As Single
End Class

Public Class PlotArea
    Public Property Left As Single
End Class

Public Class Shapes
    Friend Items As New List(Of Shape)

    ''' <summary>
    ''' Orientation, position and size are ignored here, whereas Excel lays out the text box by
    ''' them.
    ''' </summary>
    Public Function AddTextBox(ByVal Orientation As Integer, ByVal Left As Single, ByVal Top As Single, ByVal Width As Single, ByVal Height As Single) As Shape
        Dim box As New Shape
        Items.Add(box)
        Return box
    End Function
End Class

Public Class Shape
    Public ReadOnly Property TextFrame As New TextFrame
End Class

Public Class TextFrame
    Public ReadOnly Property Characters As New Characters
End Class

Public Class Axis
    Friend Deleted As Boolean
    Public Property HasTitle As Boolean
    Public ReadOnly Property AxisTitle As New AxisTitle
    Public Property TickLabelSpacing As Integer
    Public Property TickMarkSpacing As Integer
    Public Property MinimumScaleIsAuto As Boolean
    Public Property MaximumScaleIsAuto As Boolean
    Public Property MajorUnitIsAuto As Boolean
    Public Property MinorUnitIsAuto As Boolean
    Public Property CrossesAt As Double
    Public Property MinimumScale As Double
    Public Property MaximumScale As Double

    Public Sub Delete()
        Deleted = True
    End Sub
End Class

Public Class AxisTitle
    Public ReadOnly Property Font As New Font(Nothing, Nothing)
    Public Property Caption As String
End Class
