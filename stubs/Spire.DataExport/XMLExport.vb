' Stands in for Spire.DataExport's XMLExport: writes the result with DataTable.WriteXml.
Imports Spire.DataExport.Common

Namespace Spire.DataExport.XML

    Public Class XMLExport
        Inherits ExportBase

        ''' <summary>One element a row, one child a non-NULL value, in XML's own value forms
        ''' (dates without an offset).</summary>
        Protected Overrides Sub WriteFile(table As DataTable)
            For Each column As DataColumn In table.Columns
                If column.DataType Is GetType(Date) Then column.DateTimeMode = DataSetDateTime.Unspecified
            Next
            table.WriteXml(FileName)
        End Sub
    End Class

End Namespace
