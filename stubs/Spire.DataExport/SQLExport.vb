' Stands in for Spire.DataExport's SQLExport: writes the result as an SQL script of INSERT statements.
Imports System.Globalization
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports Spire.DataExport.Common

Namespace Spire.DataExport.SQL

    Public Class SQLExport
        Inherits ExportBase

        Public Property TableName As String
        Public Property CommitStatement As String

        ''' <summary>One "INSERT INTO TableName (columns) VALUES (...);" a row, then CommitStatement.
        ''' Numbers are SQL literals; dates and times are quoted in the DataFormats patterns.</summary>
        Protected Overrides Sub WriteFile(table As DataTable)
            Dim columns = table.Columns.Cast(Of DataColumn)().ToList()
            Dim head As String = "INSERT INTO " & TableName & " (" & String.Join(", ", columns.Select(Function(c) Name(c.ColumnName))) & ") VALUES ("
            Using writer As New StreamWriter(FileName, False, New UTF8Encoding(False))
                For Each row As DataRow In table.Rows
                    writer.WriteLine(head & String.Join(", ", columns.Select(Function(c) Literal(row, c))) & ");")
                Next
                If Not String.IsNullOrEmpty(CommitStatement) Then writer.WriteLine(CommitStatement)
            End Using
        End Sub

        Private Shared Function Name(columnName As String) As String
            Return If(Regex.IsMatch(columnName, "^[A-Za-z_][A-Za-z0-9_]*$"), columnName, "[" & columnName.Replace("]", "]]") & "]")
        End Function

        Private Function Literal(row As DataRow, column As DataColumn) As String
            Dim value As Object = row(column)
            If value Is DBNull.Value Then Return "NULL"
            Select Case KindOf(column)
                Case ValueKind.Integer, ValueKind.Float, ValueKind.Currency
                    Return Convert.ToString(value, CultureInfo.InvariantCulture)
            End Select
            If TypeOf value Is Boolean Then Return If(CBool(value), "1", "0")
            Return "'" & FormatValue(row, column).Replace("'", "''") & "'"
        End Function
    End Class

End Namespace
