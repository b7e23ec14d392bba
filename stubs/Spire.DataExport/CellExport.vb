' Stands in for Spire.DataExport's XLS.CellExport: writes the result as an Excel 97-2003 .xls
' through NPOI's HSSF.
Imports System.IO
Imports NPOI.HSSF.UserModel
Imports NPOI.SS.UserModel
Imports Spire.DataExport.Common

Namespace Spire.DataExport.XLS

    ''' <summary>Colours by their index in Excel's palette.</summary>
    Public Enum CellColor As Short
        Blue = 12
    End Enum

    Public Enum XlsFontUnderline As Byte
        [Single] = 1
    End Enum

    Public Enum HorizontalAlignment
        Left = 1
    End Enum

    Public Enum VerticalAlignment
        Top = 0
    End Enum

    Public Class XlsFont
        Public Property Name As String = "Arial"
        Public Property Size As Short = 10
        Public Property Bold As Boolean
        Public Property Color As CellColor
        Public Property Underline As XlsFontUnderline
    End Class

    Public Class CellAlignment
        Public Property Horizontal As HorizontalAlignment
        Public Property Vertical As VerticalAlignment
    End Class

    Public Class CellFormat
        Public Property Font As New XlsFont()
        Public Property Alignment As New CellAlignment()
    End Class

    Public Class SheetOptions
        Public Property AggregateFormat As New CellFormat()
        Public Property CustomDataFormat As New CellFormat()
        Public Property DefaultFont As New XlsFont()
        Public Property FooterFormat As New CellFormat()
        Public Property HeaderFormat As New CellFormat()
        Public Property HyperlinkFormat As New CellFormat()
        Public Property NoteFormat As New CellFormat()
        Public Property TitlesFormat As New CellFormat()
    End Class

    Public Class CellExport
        Inherits ExportBase

        Public Property AutoFitColWidth As Boolean
        Public Property SheetOptions As New SheetOptions()

        ''' <summary>One sheet: the column names in TitlesFormat's font, then the rows in DefaultFont,
        ''' numbers and dates as such with DataFormats' patterns as Excel number formats.</summary>
        Protected Overrides Sub WriteFile(table As DataTable)
            Dim book As New HSSFWorkbook()
            Dim sheet As ISheet = book.CreateSheet("Tabelle1")
            Dim titleStyle As ICellStyle = book.CreateCellStyle()
            titleStyle.SetFont(MakeFont(book, SheetOptions.TitlesFormat.Font))
            Dim dataFont As IFont = MakeFont(book, SheetOptions.DefaultFont)
            Dim styles As New Dictionary(Of ValueKind, ICellStyle)
            For Each kind As ValueKind In [Enum].GetValues(GetType(ValueKind))
                Dim style As ICellStyle = book.CreateCellStyle()
                style.SetFont(dataFont)
                Dim pattern As String = PatternOf(kind)
                ' Excel's date codes: m is month or minute by context, h without AM/PM counts 24 hours.
                If kind = ValueKind.DateTime OrElse kind = ValueKind.Time Then pattern = pattern.ToLowerInvariant()
                If pattern <> "" Then style.DataFormat = book.CreateDataFormat().GetFormat(pattern)
                styles(kind) = style
            Next

            Dim columns = table.Columns.Cast(Of DataColumn)().ToList()
            Dim header As IRow = sheet.CreateRow(0)
            For i As Integer = 0 To columns.Count - 1
                Dim cell As ICell = header.CreateCell(i)
                cell.SetCellValue(columns(i).ColumnName)
                cell.CellStyle = titleStyle
            Next
            For r As Integer = 0 To table.Rows.Count - 1
                Dim row As IRow = sheet.CreateRow(r + 1)
                For i As Integer = 0 To columns.Count - 1
                    Dim kind As ValueKind = KindOf(columns(i))
                    Dim cell As ICell = row.CreateCell(i)
                    cell.CellStyle = styles(kind)
                    Dim value As Object = table.Rows(r)(i)
                    If value Is DBNull.Value Then Continue For
                    Select Case kind
                        Case ValueKind.Integer, ValueKind.Float, ValueKind.Currency : cell.SetCellValue(Convert.ToDouble(value))
                        Case ValueKind.DateTime : cell.SetCellValue(CDate(value))
                        Case ValueKind.Time : cell.SetCellValue(CType(value, TimeSpan).TotalDays)
                        Case Else
                            If TypeOf value Is Boolean Then cell.SetCellValue(CBool(value)) Else cell.SetCellValue(Convert.ToString(value, Culture))
                    End Select
                Next
            Next
            If AutoFitColWidth Then
                For i As Integer = 0 To columns.Count - 1
                    sheet.AutoSizeColumn(i)
                Next
            End If
            Using stream As New FileStream(FileName, FileMode.Create, FileAccess.Write)
                book.Write(stream)
            End Using
        End Sub

        Private Shared Function MakeFont(book As HSSFWorkbook, font As XlsFont) As IFont
            Dim result As IFont = book.CreateFont()
            result.FontName = font.Name
            result.FontHeightInPoints = font.Size
            result.IsBold = font.Bold
            If font.Color <> 0 Then result.Color = font.Color
            result.Underline = CType(font.Underline, FontUnderlineType)
            Return result
        End Function
    End Class

End Namespace
