' Stands in for Spire.DataExport's HTMLExport: writes the result as a plain HTML table.
Imports System.IO
Imports System.Net
Imports System.Text
Imports Spire.DataExport.Common

Namespace Spire.DataExport.HTML

    ''' <summary>The style the caller picks by number; the table is written plain whatever it is.</summary>
    Public Enum HtmlStyle
        Style5 = 5
    End Enum

    Public Class HtmlTextOptions
        Public Property Font As Font
    End Class

    Public Class HTMLExport
        Inherits ExportBase

        Public Property HtmlStyle As HtmlStyle
        Public Property HtmlTextOptions As New HtmlTextOptions()

        Protected Overrides Sub WriteFile(table As DataTable)
            Dim columns = table.Columns.Cast(Of DataColumn)().ToList()
            Dim css As String = "table{border-collapse:collapse"
            Dim font As Font = HtmlTextOptions.Font
            If font IsNot Nothing Then
                css &= ";font-family:'" & font.OriginalFontName & "';font-size:" & font.SizeInPoints.ToString(Globalization.CultureInfo.InvariantCulture) & "pt" &
                    If(font.Bold, ";font-weight:bold", "")
            End If
            css &= "}th,td{border:1px solid #999;padding:2px 4px;text-align:left}"
            Using writer As New StreamWriter(FileName, False, New UTF8Encoding(False))
                writer.WriteLine("<!DOCTYPE html>")
                writer.WriteLine("<html><head><meta charset=""utf-8""><title>" & WebUtility.HtmlEncode(Path.GetFileNameWithoutExtension(FileName)) & "</title>")
                writer.WriteLine("<style>" & css & "</style></head>")
                writer.WriteLine("<body><table>")
                writer.WriteLine("<tr>" & String.Concat(columns.Select(Function(c) "<th>" & WebUtility.HtmlEncode(c.ColumnName) & "</th>")) & "</tr>")
                For Each row As DataRow In table.Rows
                    writer.WriteLine("<tr>" & String.Concat(columns.Select(Function(c) "<td>" & WebUtility.HtmlEncode(FormatValue(row, c)) & "</td>")) & "</tr>")
                Next
                writer.WriteLine("</table></body></html>")
            End Using
        End Sub
    End Class

End Namespace
