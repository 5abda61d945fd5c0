' Stand-in for Excel's interop assembly, with only the members that SelneVel uses. Workbooks.Open
' reads a real .xls file through ExcelDataReader.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Imports ExcelDataReader

Namespace Microsoft.Office.Interop.Excel
    <ProgId("Excel.Application")>
    Public Class Application
        Public ReadOnly Property Workbooks As New Workbooks With {.Application = Me}
        Public ReadOnly Property ActiveWindow As New Window
        Public ReadOnly Property ActiveWorkbook As Workbook
        Private window As ExcelWindow

        Public Sub New()
            Register("Excel.Application", Me)
        End Sub

        ''' <summary>True shows the window of the active workbook.</summary>
        Public Property Visible As Boolean
            Get
                Return window IsNot Nothing AndAlso window.Visible
            End Get
            Set(value As Boolean)
                If window Is Nothing OrElse window.IsDisposed Then window = New ExcelWindow(Me)
                window.Visible = value
            End Set
        End Property

        Friend Sub Activate(book As Workbook)
            _ActiveWorkbook = book
            If window IsNot Nothing Then window.ShowWorkbook()
        End Sub

        Public Sub Quit()
            Revoke("Excel.Application", Me)
            If window IsNot Nothing Then window.Close()
        End Sub
    End Class

    Public Class Window
        ''' <summary>The selected cells, set by Range.Select.</summary>
        Public Property RangeSelection As Range
    End Class

    Public Class Workbooks
        Inherits List(Of Workbook)
        Friend Application As Application

        ''' <summary>Raises Excel's error 1004 (HRESULT &amp;H800A03EC) for a file it can't read.</summary>
        Public Function Open(Filename As String) As Workbook
            Dim book As New Workbook With {.FullName = IO.Path.GetFullPath(Filename), .Application = Application}
            Try
                Using stream = IO.File.OpenRead(Filename), reader = ExcelReaderFactory.CreateReader(stream)
                    Do
                        Dim sheet As New Worksheet With {.Name = reader.Name, .Application = Application}
                        While reader.Read()
                            Dim row(reader.FieldCount - 1) As Object
                            reader.GetValues(row)
                            sheet.Rows.Add(row)
                        End While
                        book.Sheets.Add(sheet)
                    Loop While reader.NextResult()
                End Using
            Catch ex As Exception
                Throw New COMException("Excel cannot open the file '" & Filename & "'.", &H800A03EC)
            End Try
            ' A file that is already open is added again as a second workbook, whereas Excel keeps
            ' one open workbook per file name.
            Add(book)
            book.Activate()
            Return book
        End Function
    End Class

    Public Class Workbook
        Public Property FullName As String
        Public ReadOnly Property Sheets As New List(Of Worksheet)
        Friend Application As Application

        ''' <summary>
        ''' Only a sheet name is taken, and an unknown name throws InvalidOperationException from
        ''' First; Excel also takes a 1-based index and raises a COM error for a missing sheet.
        ''' </summary>
        Public Function Worksheets(Index As String) As Worksheet
            Return Sheets.First(Function(sheet) sheet.Name = Index)
        End Function

        Public Sub Activate()
            Application.Activate(Me)
        End Sub
    End Class

    Public Class Worksheet
        Public Property Name As String
        Friend ReadOnly Rows As New List(Of Object())
        Friend Application As Application

        ''' <summary>A cell ("B2") or a block ("A1:C5"), with or without "$".</summary>
        Public Function Range(Cell1 As String) As Range
            ' Only A1-style cells and blocks are parsed, so a defined name or an address with
            ' several areas raises error 1004 here, though Excel accepts both.
            Dim corners = Cell1.Split(":"c)
            Return New Range(Me, CellIndex(corners(0)), CellIndex(corners(corners.Length - 1)))
        End Function

        Friend Function CellValue(row As Integer, column As Integer) As Object
            If row > Rows.Count OrElse column > Rows(row - 1).Length Then Return Nothing
            Return Rows(row - 1)(column - 1)
        End Function

        Private Shared Function CellIndex(address As String) As Drawing.Point
            Dim parts = Regex.Match(address, "^\$?([A-Za-z]{1,3})\$?([0-9]+)$")
            If Not parts.Success Then Throw New COMException("Invalid range '" & address & "'.", &H800A03EC)
            Dim column = 0
            For Each letter In parts.Groups(1).Value.ToUpper()
                column = column * 26 + AscW(letter) - AscW("A"c) + 1
            Next
            Return New Drawing.Point(column, CInt(parts.Groups(2).Value))
        End Function
    End Class

    Public Class Range
        Public ReadOnly Property Worksheet As Worksheet
        Private ReadOnly first, last As Drawing.Point

        Friend Sub New(sheet As Worksheet, first As Drawing.Point, last As Drawing.Point)
            Worksheet = sheet
            Me.first = first
            Me.last = last
        End Sub

        ''' <summary>The values as a 2-D array that starts at (1, 1).</summary>
        Public ReadOnly Property Value As Object
            Get
                ' Always a 2-D array, even for a single cell, where Excel's Value gives the cell's
                ' value itself.
                Dim values = Array.CreateInstance(GetType(Object), {last.Y - first.Y + 1, last.X - first.X + 1}, {1, 1})
                For row = 1 To values.GetLength(0)
                    For column = 1 To values.GetLength(1)
                        values.SetValue(Worksheet.CellValue(first.Y + row - 1, first.X + column - 1), row, column)
                    Next
                Next
                Return values
            End Get
        End Property

        Public Function AddressLocal() As String
            Dim address = CellAddress(first)
            If last <> first Then address &= ":" & CellAddress(last)
            Return address
        End Function

        Public Sub [Select]()
            Worksheet.Application.ActiveWindow.RangeSelection = Me
        End Sub

        Private Shared Function CellAddress(cell As Drawing.Point) As String
            Return "$" & ColumnName(cell.X) & "$" & cell.Y
        End Function

        Friend Shared Function ColumnName(column As Integer) As String
            Dim letters = ""
            Do While column > 0
                letters = ChrW(AscW("A"c) + (column - 1) Mod 26) & letters
                column = (column - 1) \ 26
            Loop
            Return letters
        End Function
    End Class
End Namespace
