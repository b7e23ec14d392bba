' Exports the result of one SQL query to a file as PDF, Excel, HTML, RTF, XML, an SQL insert
' script or CSV, using the Spire.DataExport components. Each shared method follows the same
' sequence: create the exporter, set the de-DE number and time formats plus format-specific
' styling, open the TORTERIODataSource connection, attach a command built from tsql, and call
' SaveToFile. The query itself runs inside SaveToFile. Every method closes the connection in
' Finally and reports errors through LogHandler instead of throwing, so callers cannot detect a
' failed export from the call alone.
Imports Spire.DataExport.Common
Imports Spire.DataExport.XLS
Imports Spire.DataExport.RTF
Imports Spire.DataExport.TXT
Imports TORTERIO
Imports TORTERIO.XMLStructure
Imports Spire.DataExport
Imports Spire.DataExport.HTML
Imports Spire.DataExport.XML
Imports Spire.DataExport.SQL
Imports Spire.DataExport.XLSX
Imports Spire.DataExport.PDF
Imports System.Text.RegularExpressions

Public Class Exports
    ''' <summary>
    ''' Writes tsql's result set to FileName as a PDF page layout. The PDF options set both
    ''' PageFormat.A4 and explicit width, height and margin values.
    ''' </summary>
    Public Shared Sub ExportPDF(ByVal m_ds As TORTERIODataSource, ByVal tsql As String, ByVal FileName As String)
        Try
            Dim r1 As New PDFExport()
            r1.ActionAfterExport = ActionType.OpenView
            ' Under de-DE, grouping uses a period and decimals use a comma. So .NET formatting of
            ' 1234567.5 with "#,###,##0.00" gives "1.234.567,50". DateTime and Time use 24-hour
            ' hours and no leading zero on month or day.
            r1.DataFormats.CultureName = "de-DE"
            r1.DataFormats.Currency = "#,###,##0.00"
            r1.DataFormats.DateTime = "yyyy-M-d H:mm"
            r1.DataFormats.[Float] = "#,###,##0.00"
            r1.DataFormats.Integer = "#,###,##0"
            r1.DataFormats.Time = "H:mm"
            r1.PDFOptions.PageOptions.Format = PageFormat.A4
            r1.PDFOptions.PageOptions.Height = 11.67
            r1.PDFOptions.PageOptions.MarginBottom = 0.78
            r1.PDFOptions.PageOptions.MarginLeft = 1.17
            r1.PDFOptions.PageOptions.MarginRight = 0.57
            r1.PDFOptions.PageOptions.MarginTop = 0.78
            r1.PDFOptions.PageOptions.Width = 8.25
            ' The connection must be open before CreateCommand, because the command takes its
            ' connection from m_ds.Connection.
            m_ds.OpenConnection()
            Dim cmd As System.Data.Common.DbCommand = m_ds.Connection.CreateCommand()
            cmd.CommandText = tsql
            ' The exporter receives the command unexecuted and runs it itself during SaveToFile.
            ' This means a bad query surfaces as an exception from SaveToFile.
            r1.SQLCommand = cmd
            r1.FileName = FileName
            r1.SaveToFile()
        Catch e As Exception
            ' The exception is logged and shown here, not rethrown. Execution continues into
            ' Finally and then returns normally.
            LogHandler.ShowError(GetType(Exports), "Fehler beim PDF-Export " & e.Message, e)
        Finally
            ' This runs on success and on any failure, including one thrown while setting options
            ' before OpenConnection was reached.
            m_ds.CloseConnection()
        End Try
    End Sub
    ''' <summary>
    ''' Excel variant of the same sequence. Columns are auto-fitted, and every sheet section is
    ''' styled explicitly.
    ''' </summary>
    Public Shared Sub ExportXLS(ByVal m_ds As TORTERIODataSource, ByVal tsql As String, ByVal FileName As String)
        Try
            Dim r1 As New XLS.CellExport()
            r1.ActionAfterExport = ActionType.OpenView
            r1.AutoFitColWidth = True
            r1.DataFormats.CultureName = "de-DE"
            r1.DataFormats.Currency = "#,###,##0.00"
            r1.DataFormats.DateTime = "yyyy-M-d H:mm"
            r1.DataFormats.[Float] = "#,###,##0.00"
            r1.DataFormats.Integer = "#,###,##0"
            r1.DataFormats.Time = "H:mm"
            ' The header, footer, title, aggregate, data and hyperlink areas all get Arial. Notes
            ' alone use bold 8-point Tahoma aligned top-left.
            r1.SheetOptions.AggregateFormat.Font.Name = "Arial"
            r1.SheetOptions.CustomDataFormat.Font.Name = "Arial"
            r1.SheetOptions.DefaultFont.Name = "Arial"
            r1.SheetOptions.FooterFormat.Font.Name = "Arial"
            r1.SheetOptions.HeaderFormat.Font.Name = "Arial"
            r1.SheetOptions.HyperlinkFormat.Font.Color = CellColor.Blue
            r1.SheetOptions.HyperlinkFormat.Font.Name = "Arial"
            r1.SheetOptions.HyperlinkFormat.Font.Underline = XlsFontUnderline.Single
            r1.SheetOptions.NoteFormat.Alignment.Horizontal = XLS.HorizontalAlignment.Left
            r1.SheetOptions.NoteFormat.Alignment.Vertical = XLS.VerticalAlignment.Top
            r1.SheetOptions.NoteFormat.Font.Bold = True
            r1.SheetOptions.NoteFormat.Font.Name = "Tahoma"
            r1.SheetOptions.NoteFormat.Font.Size = 8
            r1.SheetOptions.TitlesFormat.Font.Bold = True
            r1.SheetOptions.TitlesFormat.Font.Name = "Arial"
            m_ds.OpenConnection()
            Dim cmd As System.Data.Common.DbCommand = m_ds.Connection.CreateCommand()
            cmd.CommandText = tsql
            r1.SQLCommand = cmd
            r1.FileName = FileName
            r1.SaveToFile()
        Catch e As Exception
            LogHandler.ShowError(GetType(Exports), "Fehler beim Excel-Export " & e.Message, e)
        Finally
            m_ds.CloseConnection()
        End Try
    End Sub
    Public Shared Sub ExportHTML(ByVal m_ds As TORTERIODataSource, ByVal tsql As String, ByVal FileName As String)
        Try
            ' Declared As Object, so the property sets and SaveToFile below are resolved by late
            ' binding at run time. Compile-time checking of their names is lost.
            Dim r2 As Object = New HTML.HTMLExport()
            r2.ActionAfterExport = ActionType.OpenView
            r2.DataFormats.CultureName = "de-DE"
            r2.DataFormats.Currency = "#,###,##0.00"
            r2.DataFormats.DateTime = "yyyy-M-d H:mm"
            r2.DataFormats.[Float] = "#,###,##0.00"
            r2.DataFormats.Integer = "#,###,##0"
            r2.DataFormats.Time = "H:mm"
            r2.HtmlStyle = CType(5, HTML.HtmlStyle)
            ' The Font(String, Single) constructor measures the size of 8 in points.
            r2.HtmlTextOptions.Font = New System.Drawing.Font("Arial", 8)
            m_ds.OpenConnection()
            Dim cmd As System.Data.Common.DbCommand = m_ds.Connection.CreateCommand()
            cmd.CommandText = tsql
            r2.SQLCommand = cmd
            r2.FileName = FileName
            r2.SaveToFile()
        Catch e As Exception
            LogHandler.ShowError(GetType(Exports), "Fehler beim HTML-Export " & e.Message, e)
        Finally
            m_ds.CloseConnection()
        End Try
    End Sub
    Public Shared Sub ExportRTF(ByVal m_ds As TORTERIODataSource, ByVal tsql As String, ByVal FileName As String)
        Try
            Dim r1 As New RTFExport()
            r1.ActionAfterExport = ActionType.OpenView
            r1.DataFormats.CultureName = "de-DE"
            r1.DataFormats.Currency = "#,###,##0.00"
            r1.DataFormats.DateTime = "yyyy-M-d H:mm"
            r1.DataFormats.[Float] = "#,###,##0.00"
            r1.DataFormats.Integer = "#,###,##0"
            r1.DataFormats.Time = "H:mm"
            ' Data, footer and header fonts give size 10 in GraphicsUnit.World. The title font at
            ' the next lines uses the default point unit, so the two sizes are not in the same
            ' unit.
            r1.RTFOptions.DataStyle.Font = New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
            r1.RTFOptions.FooterStyle.Font = New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
            r1.RTFOptions.HeaderStyle.Font = New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.World)
            ' Only the title is centred; the other styles keep the exporter's default alignment.
            r1.RTFOptions.TitleStyle.Alignment = RtfTextAlignment.Center
            r1.RTFOptions.TitleStyle.Font = New System.Drawing.Font("Arial", 10, System.Drawing.FontStyle.Bold)
            m_ds.OpenConnection()
            Dim cmd As System.Data.Common.DbCommand = m_ds.Connection.CreateCommand()
            cmd.CommandText = tsql
            r1.SQLCommand = cmd
            r1.FileName = FileName
            r1.SaveToFile()
        Catch e As Exception
            LogHandler.ShowError(GetType(Exports), "Fehler beim RTF-Export " & e.Message, e)
        Finally
            m_ds.CloseConnection()
        End Try
    End Sub
    Public Shared Sub ExportXML(ByVal m_ds As TORTERIODataSource, ByVal tsql As String, ByVal FileName As String)
        Try
            ' Late-bound like the HTML exporter. Only the shared data formats are configured for
            ' XML.
            Dim r1 As Object = New XML.XMLExport()
            r1.ActionAfterExport = ActionType.OpenView
            r1.DataFormats.CultureName = "de-DE"
            r1.DataFormats.Currency = "#,###,##0.00"
            r1.DataFormats.DateTime = "yyyy-M-d H:mm"
            r1.DataFormats.[Float] = "#,###,##0.00"
            r1.DataFormats.Integer = "#,###,##0"
            r1.DataFormats.Time = "H:mm"
            m_ds.OpenConnection()
            Dim cmd As System.Data.Common.DbCommand = m_ds.Connection.CreateCommand()
            cmd.CommandText = tsql
            r1.SQLCommand = cmd
            r1.FileName = FileName
            r1.SaveToFile()
        Catch e As Exception
            LogHandler.ShowError(GetType(Exports), "Fehler beim XML-Export " & e.Message, e)
        Finally
            m_ds.CloseConnection()
        End Try
    End Sub
    Public Shared Sub ExportSQLScript(ByVal m_ds As TORTERIODataSource, ByVal tsql As String, ByVal FileName As String)
        Try
            ' Produces a script of insert statements rather than a document. CommitStatement
            ' supplies the "COMMIT" text the exporter writes into that script.
            Dim r1 As Object = New SQL.SQLExport()
            r1.ActionAfterExport = ActionType.OpenView
            r1.CommitStatement = "COMMIT"
            r1.DataFormats.CultureName = "de-DE"
            r1.DataFormats.Currency = "#,###,##0.00"
            r1.DataFormats.DateTime = "yyyy-M-d H:mm"
            r1.DataFormats.[Float] = "#,###,##0.00"
            r1.DataFormats.Integer = "#,###,##0"
            r1.DataFormats.Time = "H:mm"
            ' The inserts go into the first table after FROM in tsql. A statement without one keeps
            ' the placeholder name.
            r1.TableName = "TestTable"
            ' The match is case-insensitive, and the name runs until whitespace, semicolon, comma
            ' or a parenthesis. For "SELECT a FROM dbo.Kunden WHERE x=1" the group is
            ' "dbo.Kunden". For "select * from (select b from Orders) t", the first "from" fails
            ' because "(" cannot start a name, so the match moves on and yields "Orders".
            Dim tabelle As Match = Regex.Match(tsql, "\bfrom\s+([^\s;,()]+)", RegexOptions.IgnoreCase)
            ' Groups(1) always has at least one character when Success is true, because the
            ' character class requires one or more.
            If tabelle.Success Then r1.TableName = tabelle.Groups(1).Value
            m_ds.OpenConnection()
            Dim cmd As System.Data.Common.DbCommand = m_ds.Connection.CreateCommand()
            cmd.CommandText = tsql
            r1.SQLCommand = cmd
            r1.FileName = FileName
            r1.SaveToFile()
        Catch e As Exception
            LogHandler.ShowError(GetType(Exports), "Fehler beim SQL-Script-Export " & e.Message, e)
        Finally
            m_ds.CloseConnection()
        End Try
    End Sub
    Public Shared Sub ExportCSV(ByVal m_ds As TORTERIODataSource, ByVal tsql As String, ByVal FileName As String)
        Try
            ' TXTExport set to TextExportType.CSV. Separator and quoting are left at the
            ' exporter's defaults.
            Dim r1 As New TXTExport()
            r1.ActionAfterExport = ActionType.OpenView
            r1.DataFormats.CultureName = "de-DE"
            r1.DataFormats.Currency = "#,###,##0.00"
            r1.DataFormats.DateTime = "yyyy-M-d H:mm"
            r1.DataFormats.[Float] = "#,###,##0.00"
            r1.DataFormats.Integer = "#,###,##0"
            r1.DataFormats.Time = "H:mm"
            r1.ExportType = TextExportType.CSV
            m_ds.OpenConnection()
            Dim cmd As System.Data.Common.DbCommand = m_ds.Connection.CreateCommand()
            cmd.CommandText = tsql
            r1.SQLCommand = cmd
            r1.FileName = FileName
            r1.SaveToFile()
        Catch e As Exception
            LogHandler.ShowError(GetType(Exports), "Fehler beim CSV-Export " & e.Message, e)
        Finally
            ' Closing here mirrors the other exports. Each call opens and closes the shared data
            ' source's connection once.
            m_ds.CloseConnection()
        End Try
    End Sub
End Class
