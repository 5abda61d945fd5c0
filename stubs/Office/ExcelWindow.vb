' Stand-in for Excel's window: the active workbook's sheets, each as a grid of the values read from
' the file; the cells selected there are the application's ActiveWindow.RangeSelection.
Imports System.Windows.Forms

Namespace Microsoft.Office.Interop.Excel
    Friend Class ExcelWindow
        Inherits Form
        Private ReadOnly excel As Application

        Friend Sub New(excel As Application)
            Me.excel = excel
            Size = New Drawing.Size(500, 300)
            ShowWorkbook()
        End Sub

        Friend Sub ShowWorkbook()
            Dim book = excel.ActiveWorkbook
            Text = "Excel " & book?.FullName
            ' A new tab control each time: Mono's TabPages.Clear fails while the control has the focus.
            Controls.Clear()
            Dim sheets As New TabControl With {.Dock = DockStyle.Fill}
            Controls.Add(sheets)
            If book Is Nothing Then Return
            For Each sheet In book.Sheets
                Dim grid As New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False,
                    .ColumnCount = Math.Max(1, sheet.Rows.Select(Function(row) row.Length).DefaultIfEmpty().Max())}
                For Each column As DataGridViewColumn In grid.Columns
                    column.HeaderText = Range.ColumnName(column.Index + 1)
                    column.SortMode = DataGridViewColumnSortMode.NotSortable
                Next
                For Each row In sheet.Rows
                    grid.Rows(grid.Rows.Add(row)).HeaderCell.Value = CStr(grid.Rows.Count)
                Next
                AddHandler grid.SelectionChanged, Sub() Selected(sheet, grid)
                Dim page As New TabPage(sheet.Name)
                page.Controls.Add(grid)
                sheets.TabPages.Add(page)
            Next
        End Sub

        Private Sub Selected(sheet As Worksheet, grid As DataGridView)
            Dim cells = grid.SelectedCells.Cast(Of DataGridViewCell)().ToList()
            If cells.Count = 0 Then Return
            ' The bounding block of all selected cells becomes the selection, so cells picked
            ' apart give one rectangle, whereas Excel's RangeSelection keeps separate areas.
            Call New Range(sheet, New Drawing.Point(cells.Min(Function(c) c.ColumnIndex) + 1, cells.Min(Function(c) c.RowIndex) + 1),
                      New Drawing.Point(cells.Max(Function(c) c.ColumnIndex) + 1, cells.Max(Function(c) c.RowIndex) + 1)).Select()
        End Sub
    End Class
End Namespace
