Imports System.Globalization
Imports System.IO
Imports ExcelDataReader

Namespace Cylaza.Sysatro.CAS.Core

    ''' <summary>
    ''' Reads uploaded workbooks through ExcelDataReader and reads customer templates from the
    ''' database. The class holds no fields, and each workbook method opens its own stream and
    ''' reader, so every call reads the file again from its first sheet.
    ''' </summary>
    Public Class CollectionBLL

        'The workbook's sheets in order, in a Table_Name column, named "Sheet$"
        Public Function GetSheetName(ByVal path As String, ByVal fileType As String) As DataTable
            Dim dt As New DataTable
            dt.Columns.Add("Table_Name")
            Using stream As FileStream = File.OpenRead(path), reader As IExcelDataReader = OpenWorkbook(stream, fileType)
                Do
                    ' The reader starts on the first sheet, and NextResult returns False after the
                    ' last one, so the Do...Loop While adds one row per sheet in workbook order.
                    ' For example, sheets Bills and Other give "Bills$" and "Other$".
                    dt.Rows.Add(reader.Name & "$")
                Loop While reader.NextResult()
            End Using
            Return dt
        End Function

        'The rows of the sheet named "[Sheet$]" that fit the filter (empty: all), first row as column names, every cell as text
        Public Function GetSheetData(ByVal path As String, ByVal fileType As String, ByVal sheet As String, ByVal filter As String) As DataTable
            Dim dt As New DataTable
            ' "[Bills$]" becomes "Bills": Trim strips the brackets at both ends and TrimEnd drops
            ' the trailing "$", which leaves the name as reader.Name reports it.
            Dim name As String = sheet.Trim("["c, "]"c).TrimEnd("$"c)
            Using stream As FileStream = File.OpenRead(path), reader As IExcelDataReader = OpenWorkbook(stream, fileType)
                While reader.Name <> name
                    ' When no sheet has that name, the table comes back with no columns and no
                    ' rows.
                    If Not reader.NextResult() Then Return dt
                End While
                While reader.Read()
                    Dim cells(reader.FieldCount - 1) As Object
                    For i As Integer = 0 To reader.FieldCount - 1
                        cells(i) = CellText(reader.GetValue(i))
                    Next
                    ' The table has no columns until the first row is read, so that row becomes
                    ' the header and every later row is data. A blank header cell gets "F" plus
                    ' its 1-based position, so an empty third cell names column "F3".
                    If dt.Columns.Count = 0 Then
                        For i As Integer = 0 To cells.Length - 1
                            dt.Columns.Add(If(cells(i) = "", "F" & (i + 1), cells(i)))
                        Next
                    Else
                        dt.Rows.Add(cells)
                    End If
                End While
            End Using
            ' An empty filter skips DataTable.Select. Otherwise the filter uses DataTable
            ' expression syntax, and because every column holds text, comparisons are textual.
            If filter = "" Then Return dt
            Dim rows As DataRow() = dt.Select(filter)
            ' CopyToDataTable throws on an empty sequence, so no match returns Clone: the same
            ' columns with no rows.
            Return If(rows.Length > 0, rows.CopyToDataTable(), dt.Clone())
        End Function

        'Header names of the customer's sheets (Name) and the receipt fields they fill (Field)
        Public Function LoadAutomationTemplate(ByVal customerCode As String) As DataTable
            ' The customer code binds as @p0, and the rows come back in AT_SLNO order.
            Return Db.Table("SELECT AT_NAME AS Name, AT_FIELD AS Field FROM AUTOMATION_TEMPLATE WHERE AT_CUCODE = @p0 ORDER BY AT_SLNO", customerCode)
        End Function

        Private Function OpenWorkbook(ByVal stream As Stream, ByVal fileType As String) As IExcelDataReader
            ' Only the exact extension ".xls" opens the legacy binary reader. Any other value is
            ' read as an Open XML workbook.
            If fileType = ".xls" Then Return ExcelReaderFactory.CreateBinaryReader(stream)
            Return ExcelReaderFactory.CreateOpenXmlReader(stream)
        End Function

        'Dates in the program's format, the one Save parses
        Private Function CellText(ByVal value As Object) As String
            ' hh is the 12-hour clock and tt is AM or PM. For example, 3 Nov 2026 10:30 gives
            ' "03/11/2026 10:30:00 AM".
            If TypeOf value Is DateTime Then Return CDate(value).ToString("dd/MM/yyyy hh:mm:ss tt", CultureInfo.InvariantCulture)
            ' The invariant culture keeps "." as the decimal point. A null or DBNull cell becomes
            ' "".
            Return Convert.ToString(value, CultureInfo.InvariantCulture)
        End Function

    End Class

End Namespace
