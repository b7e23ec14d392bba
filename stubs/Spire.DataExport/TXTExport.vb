' Stands in for Spire.DataExport's TXTExport: writes the result as CSV the way a German Excel reads it.
Imports System.IO
Imports System.Text
Imports Spire.DataExport.Common

Namespace Spire.DataExport.TXT

    Public Enum TextExportType
        CSV
    End Enum

    Public Class TXTExport
        Inherits ExportBase

        Public Property ExportType As TextExportType

        ''' <summary>';' between fields, CRLF between lines, UTF-8 with BOM; a field is quoted
        ''' when it holds ';', '"' or a line break.</summary>
        Protected Overrides Sub WriteFile(table As DataTable)
            Dim columns = table.Columns.Cast(Of DataColumn)().ToList()
            Using writer As New StreamWriter(FileName, False, Encoding.UTF8)
                writer.NewLine = vbCrLf
                writer.WriteLine(String.Join(";", columns.Select(Function(c) Quote(c.ColumnName))))
                For Each row As DataRow In table.Rows
                    writer.WriteLine(String.Join(";", columns.Select(Function(c) Quote(FormatValue(row, c)))))
                Next
            End Using
        End Sub

        Private Shared Function Quote(text As String) As String
            If text.IndexOfAny({";"c, """"c, ControlChars.Cr, ControlChars.Lf}) < 0 Then Return text
            Return """" & text.Replace("""", """""") & """"
        End Function
    End Class

End Namespace
