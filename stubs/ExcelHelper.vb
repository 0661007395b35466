' Stand-in for the outside Excel export library: ShowExcelObj.ShowExcel sends a DataTable as an
' .xls workbook, written with NPOI. Only the table and the file name are used.
Imports NPOI.HSSF.UserModel

Namespace ExcelHelper
    Public Class ShowExcelObj
        Public Shared Sub ShowExcel(ByVal parDT As DataTable, ByVal parFileName As String, ByVal par3 As Object, ByVal par4 As Boolean, ByVal par5 As Object, ByVal par6 As Boolean, ByVal par7 As Object, ByVal par8 As Integer, ByVal par9 As Integer, ByVal par10 As String, ByVal par11 As Object, ByVal par12 As Object)
            Dim book As New HSSFWorkbook
            Dim sheet = book.CreateSheet("Sheet1")
            Dim header = sheet.CreateRow(0)
            For c As Integer = 0 To parDT.Columns.Count - 1
                header.CreateCell(c).SetCellValue(parDT.Columns(c).ColumnName)
            Next
            For r As Integer = 0 To parDT.Rows.Count - 1
                Dim row = sheet.CreateRow(r + 1)
                For c As Integer = 0 To parDT.Columns.Count - 1
                    row.CreateCell(c).SetCellValue(parDT.Rows(r).Item(c).ToString())
                Next
            Next

            Dim stream As New IO.MemoryStream
            book.Write(stream)
            Dim response = HttpContext.Current.Response
            response.Clear()
            response.ContentType = "application/vnd.ms-excel"
            response.AddHeader("Content-Disposition", "attachment; filename=" & parFileName)
            response.BinaryWrite(stream.ToArray())
            response.End()
        End Sub
    End Class
End Namespace
