' Stands in for Microsoft Excel's late-bound automation objects ("Excel.Application": Application, Workbooks,
' Workbook, Worksheets, Worksheet, Range); it reads .xls/.xlsx workbooks through ExcelDataReader and never writes.
Namespace Excel

    <Runtime.InteropServices.ProgId("Excel.Application")>
    Public Class Application
        ''' <summary>
        ''' Visible is only a stored flag here; no Excel window is shown or hidden.
        ''' </summary>
        Public Property Visible As Boolean
        Public ReadOnly Property Workbooks As New Workbooks

        ''' <summary>
        ''' Quit does nothing in this stub, unlike Excel, where it closes the application.
        ''' </summary>
        Public Sub Quit()
        End Sub
    End Class

    Public Class Workbooks
        Public Function Open(ByVal Filename As String) As Workbook
            Dim Book As New Workbook
            ' The workbook is opened read-only, and only its cell values are read in, unlike
            ' Excel's Open, which opens the workbook for editing.
            Using Stream As New IO.FileStream(Filename, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite),
                  Reader As ExcelDataReader.IExcelDataReader = ExcelDataReader.ExcelReaderFactory.CreateReader(Stream)
                Do
                    Dim Rows As New List(Of Object())
                    While Reader.Read()
                        Rows.Add(Enumerable.Range(0, Reader.FieldCount).Select(Function(c) Reader.GetValue(c)).ToArray())
                    End While
                    Book.Worksheets.Sheets.Add(New Worksheet(Reader.Name, Rows))
                Loop While Reader.NextResult()
            End Using
            Return Book
        End Function
    End Class

    Public Class Workbook
        Public ReadOnly Property Password As String = ""
        Public ReadOnly Property Worksheets As New Worksheets

        Public ReadOnly Property Sheets As Worksheets
            Get
                Return Worksheets
            End Get
        End Property

        ''' <summary>
        ''' Close does nothing and ignores SaveChanges, unlike Excel, which closes the workbook and
        ''' can save it.
        ''' </summary>
        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
        End Sub
    End Class

    Public Class Worksheets
        Friend ReadOnly Sheets As New List(Of Worksheet)

        Public ReadOnly Property Count As Integer
            Get
                Return Sheets.Count
            End Get
        End Property

        ' A 1-based index or a sheet name.
        Default Public ReadOnly Property Item(ByVal Index As Object) As Worksheet
            Get
                ' A sheet name that matches no sheet gives Nothing in this stub, unlike Excel,
                ' which raises an error.
                If TypeOf Index Is String Then Return Sheets.Find(Function(s) String.Equals(s.Name, Index, StringComparison.OrdinalIgnoreCase))
                Return Sheets(CInt(Index) - 1)
            End Get
        End Property
    End Class

    Public Class Worksheet
        Public ReadOnly Property Name As String
        Friend ReadOnly Values As Dictionary(Of Drawing.Point, Object) = New Dictionary(Of Drawing.Point, Object)

        Friend Sub New(ByVal name As String, ByVal rows As List(Of Object()))
            Me.Name = name
            For r As Integer = 0 To rows.Count - 1
                For c As Integer = 0 To rows(r).Length - 1
                    If rows(r)(c) IsNot Nothing AndAlso Not TypeOf rows(r)(c) Is DBNull Then Values(New Drawing.Point(c + 1, r + 1)) = rows(r)(c)
                Next
            Next
        End Sub

        ' From the first to the last filled row and column (A1 alone when the sheet is empty).
        Public ReadOnly Property UsedRange As Range
            Get
                If Values.Count = 0 Then Return New Range(Me, 1, 1, 1, 1)
                Return New Range(Me, Values.Keys.Min(Function(p) p.Y), Values.Keys.Min(Function(p) p.X), Values.Keys.Max(Function(p) p.Y), Values.Keys.Max(Function(p) p.X))
            End Get
        End Property

        Public Function Cells(ByVal RowIndex As Integer, ByVal ColumnIndex As Integer) As Range
            Return New Range(Me, RowIndex, ColumnIndex, RowIndex, ColumnIndex)
        End Function

        ' An A1-style address: "B2" or "A1:C3".
        Public Function Range(ByVal Address As String) As Range
            Dim Corners = Address.Replace("$", "").Split(":"c).Select(Function(a) Text.RegularExpressions.Regex.Match(a.ToUpperInvariant(), "([A-Z]+)(\d+)")).ToList()
            Dim Col = Function(m As Text.RegularExpressions.Match) m.Groups(1).Value.Aggregate(0, Function(n, ch) n * 26 + AscW(ch) - 64)
            Return New Range(Me, CInt(Corners(0).Groups(2).Value), Col(Corners(0)), CInt(Corners.Last.Groups(2).Value), Col(Corners.Last))
        End Function
    End Class

    Public Class Range
        Private ReadOnly Sheet As Worksheet
        Private ReadOnly Counting As Integer ' 0 cells, 1 rows, 2 columns
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Private ReadOnly LastRow, LastColumn As Integer

        Friend Sub New(ByVal sheet As Worksheet, ByVal row As Integer, ByVal column As Integer, ByVal lastRow As Integer, ByVal lastColumn As Integer, Optional ByVal counting As Integer = 0)
            Me.Sheet = sheet
            Me.Row = row
            Me.Column = column
            Me.LastRow = lastRow
            Me.LastColumn = lastColumn
            Me.Counting = counting
        End Sub

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Sheet, Row, Column, LastRow, LastColumn, 1)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Sheet, Row, Column, LastRow, LastColumn, 2)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return If(Counting = 2, 1, LastRow - Row + 1) * If(Counting = 1, 1, LastColumn - Column + 1)
            End Get
        End Property

        ' One cell gives its value; more give a 1-based 2-D array, Nothing for an empty cell.
        Public ReadOnly Property Value As Object
            Get
                Dim Cell As Object = Nothing
                If Row = LastRow AndAlso Column = LastColumn Then
                    Sheet.Values.TryGetValue(New Drawing.Point(Column, Row), Cell)
                    Return Cell
                End If
                Dim Cells As Array = Array.CreateInstance(GetType(Object), {LastRow - Row + 1, LastColumn - Column + 1}, {1, 1})
                For r As Integer = Row To LastRow
                    For c As Integer = Column To LastColumn
                        If Sheet.Values.TryGetValue(New Drawing.Point(c, r), Cell) Then Cells.SetValue(Cell, r - Row + 1, c - Column + 1)
                    Next
                Next
                Return Cells
            End Get
        End Property
    End Class
End Namespace
