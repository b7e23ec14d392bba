' Stands in for Spire.DataExport's shared part: the base that runs SQLCommand, formats the values
' with DataFormats and, after the export, opens the file with the desktop's opener.
Imports System.Data.Common
Imports System.Globalization
Imports System.IO

Namespace Spire.DataExport.Common

    Public Enum ActionType
        OpenView = 1
    End Enum

    ''' <summary>.NET format patterns for the value kinds, applied in the culture CultureName.</summary>
    Public Class DataFormatSettings
        Public Property CultureName As String = ""
        Public Property Currency As String = ""
        Public Property DateTime As String = ""
        Public Property [Float] As String = ""
        Public Property [Integer] As String = ""
        Public Property Time As String = ""
    End Class

    Public MustInherit Class ExportBase
        Public Property ActionAfterExport As ActionType
        Public Property DataFormats As New DataFormatSettings()
        Public Property SQLCommand As DbCommand
        Public Property FileName As String

        ''' <summary>Runs SQLCommand, writes all rows with a header of the column names to FileName
        ''' and then does ActionAfterExport.</summary>
        Public Sub SaveToFile()
            Dim table As New DataTable("Table")
            Using reader As DbDataReader = SQLCommand.ExecuteReader()
                Dim moneyColumns As New List(Of String)
                For i As Integer = 0 To reader.FieldCount - 1
                    If reader.GetDataTypeName(i).ToLowerInvariant().Contains("money") Then moneyColumns.Add(reader.GetName(i))
                Next
                table.Load(reader)
                For Each name As String In moneyColumns
                    If table.Columns.Contains(name) Then table.Columns(name).ExtendedProperties("Currency") = True
                Next
            End Using
            For Each column As DataColumn In table.Columns.Cast(Of DataColumn)().ToList()
                If column.DataType Is GetType(Byte()) Then table.Columns.Remove(column)
            Next
            WriteFile(table)
            If ActionAfterExport = ActionType.OpenView Then OpenView()
        End Sub

        Protected MustOverride Sub WriteFile(table As DataTable)

        Protected Enum ValueKind
            Text
            [Integer]
            [Float]
            Currency
            DateTime
            Time
        End Enum

        Protected Shared Function KindOf(column As DataColumn) As ValueKind
            Select Case Type.GetTypeCode(column.DataType)
                Case TypeCode.Byte, TypeCode.SByte, TypeCode.Int16, TypeCode.UInt16, TypeCode.Int32, TypeCode.UInt32, TypeCode.Int64, TypeCode.UInt64
                    Return ValueKind.Integer
                Case TypeCode.Single, TypeCode.Double
                    Return ValueKind.Float
                Case TypeCode.Decimal
                    Return If(column.ExtendedProperties.ContainsKey("Currency"), ValueKind.Currency, ValueKind.Float)
                Case TypeCode.DateTime
                    Return ValueKind.DateTime
            End Select
            If column.DataType Is GetType(TimeSpan) Then Return ValueKind.Time
            Return ValueKind.Text
        End Function

        ''' <summary>The pattern of DataFormats for a value kind ("" for text).</summary>
        Protected Function PatternOf(kind As ValueKind) As String
            Select Case kind
                Case ValueKind.Integer : Return DataFormats.Integer
                Case ValueKind.Float : Return DataFormats.Float
                Case ValueKind.Currency : Return DataFormats.Currency
                Case ValueKind.DateTime : Return DataFormats.DateTime
                Case ValueKind.Time : Return DataFormats.Time
            End Select
            Return ""
        End Function

        Protected ReadOnly Property Culture As CultureInfo
            Get
                Return If(String.IsNullOrEmpty(DataFormats.CultureName), CultureInfo.CurrentCulture, CultureInfo.GetCultureInfo(DataFormats.CultureName))
            End Get
        End Property

        ''' <summary>A cell's value as text, formatted with DataFormats; "" for NULL.</summary>
        Protected Function FormatValue(row As DataRow, column As DataColumn) As String
            Dim value As Object = row(column)
            If value Is DBNull.Value Then Return ""
            Dim pattern As String = PatternOf(KindOf(column))
            If TypeOf value Is TimeSpan Then value = Date.MinValue.Add(CType(value, TimeSpan))
            If pattern <> "" AndAlso TypeOf value Is IFormattable Then Return CType(value, IFormattable).ToString(pattern, Culture)
            Return Convert.ToString(value, Culture)
        End Function

        ''' <summary>Opens FileName with xdg-open when it is on PATH; never waits or fails.</summary>
        Private Sub OpenView()
            Try
                Dim opener As String = Environment.GetEnvironmentVariable("PATH").Split(Path.PathSeparator).
                    Select(Function(dir) Path.Combine(dir, "xdg-open")).FirstOrDefault(Function(p) File.Exists(p))
                ' Nothing opens, and no error shows, when no folder on PATH holds an xdg-open
                ' file, as on a usual Windows system. Spire.DataExport's OpenView instead opens
                ' the exported file in the program the system associates with it.
                If opener Is Nothing Then Return
                Dim info As New ProcessStartInfo(opener) With {.UseShellExecute = False}
                info.Arguments = """" & Path.GetFullPath(FileName).Replace("""", "\""") & """"
                Process.Start(info)?.Dispose()
            Catch ex As Exception
            End Try
        End Sub
    End Class

End Namespace
