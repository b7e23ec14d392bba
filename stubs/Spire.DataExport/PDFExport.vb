' Stands in for Spire.DataExport's PDFExport: writes the result as a PDF table through PDFsharp,
' with the DejaVu Sans font from Debian's fonts-dejavu-core.
Imports System.IO
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports PdfSharp.Pdf
Imports Spire.DataExport.Common

Namespace Spire.DataExport.PDF

    Public Enum PageFormat
        A4
    End Enum

    ''' <summary>Page size and margins in inches; Format sets Width and Height.</summary>
    Public Class PageOptions
        Private _format As PageFormat
        Public Property Width As Double = 8.27
        Public Property Height As Double = 11.69
        Public Property MarginBottom As Double = 0.5
        Public Property MarginLeft As Double = 0.5
        Public Property MarginRight As Double = 0.5
        Public Property MarginTop As Double = 0.5

        Public Property Format As PageFormat
            Get
                Return _format
            End Get
            Set(value As PageFormat)
                _format = value
                If value = PageFormat.A4 Then Width = 8.27 : Height = 11.69
            End Set
        End Property
    End Class

    Public Class PDFOptions
        Public Property PageOptions As New PageOptions()
    End Class

    Public Class PDFExport
        Inherits ExportBase

        Private Const FontSize As Double = 8

        Public Property PDFOptions As New PDFOptions()

        ''' <summary>A table, its header repeated on each page; each column as wide as its widest
        ''' value, narrowed in proportion when they don't fit, and values cut at the column's edge.</summary>
        Protected Overrides Sub WriteFile(table As DataTable)
            If TypeOf GlobalFontSettings.FontResolver IsNot DiskFontResolver Then GlobalFontSettings.FontResolver = New DiskFontResolver()
            Dim page As PageOptions = PDFOptions.PageOptions
            Dim regular As New XFont("DejaVu Sans", FontSize, XFontStyleEx.Regular)
            Dim bold As New XFont("DejaVu Sans", FontSize, XFontStyleEx.Bold)
            Dim columns = table.Columns.Cast(Of DataColumn)().ToList()
            Dim header As String() = columns.Select(Function(c) c.ColumnName).ToArray()
            Dim rows As List(Of String()) = table.Rows.Cast(Of DataRow)().Select(Function(r) columns.Select(Function(c) FormatValue(r, c)).ToArray()).ToList()

            Dim left As Double = XUnit.FromInch(page.MarginLeft).Point
            Dim top As Double = XUnit.FromInch(page.MarginTop).Point
            Dim usable As Double = XUnit.FromInch(page.Width - page.MarginLeft - page.MarginRight).Point
            Dim bottom As Double = XUnit.FromInch(page.Height - page.MarginBottom).Point
            Dim lineHeight As Double = FontSize * 1.4
            Const padding As Double = 4

            Using document As New PdfDocument()
                Dim widths(columns.Count - 1) As Double
                Dim measure As XGraphics = XGraphics.CreateMeasureContext(New XSize(1000, 1000), XGraphicsUnit.Point, XPageDirection.Downwards)
                For i As Integer = 0 To columns.Count - 1
                    Dim index As Integer = i
                    widths(i) = Math.Max(measure.MeasureString(header(i), bold).Width,
                        rows.Select(Function(r) measure.MeasureString(r(index), regular).Width).DefaultIfEmpty(0).Max()) + padding
                Next
                Dim total As Double = widths.Sum()
                If total > usable Then widths = widths.Select(Function(w) w * usable / total).ToArray()

                Dim gfx As XGraphics = Nothing
                Dim y As Double = 0
                Dim drawRow = Sub(cells As String(), font As XFont)
                                  If gfx Is Nothing OrElse y + lineHeight > bottom Then
                                      gfx?.Dispose()
                                      Dim pdfPage As PdfPage = document.AddPage()
                                      pdfPage.Width = XUnit.FromInch(page.Width)
                                      pdfPage.Height = XUnit.FromInch(page.Height)
                                      gfx = XGraphics.FromPdfPage(pdfPage)
                                      y = top
                                      If cells IsNot header Then DrawCells(gfx, header, bold, left, y, widths, lineHeight) : y += lineHeight
                                  End If
                                  DrawCells(gfx, cells, font, left, y, widths, lineHeight)
                                  y += lineHeight
                              End Sub
                drawRow(header, bold)
                For Each cells As String() In rows
                    drawRow(cells, regular)
                Next
                gfx.Dispose()
                document.Save(FileName)
            End Using
        End Sub

        Private Shared Sub DrawCells(gfx As XGraphics, cells As String(), font As XFont, left As Double, y As Double, widths As Double(), lineHeight As Double)
            Dim x As Double = left
            For i As Integer = 0 To cells.Length - 1
                Dim text As String = cells(i).Replace(vbCr, " ").Replace(vbLf, " ")
                While text.Length > 0 AndAlso gfx.MeasureString(text, font).Width > widths(i) - 2
                    text = text.Substring(0, text.Length - 1)
                End While
                gfx.DrawString(text, font, XBrushes.Black, New XRect(x + 1, y, widths(i) - 2, lineHeight), XStringFormats.CenterLeft)
                x += widths(i)
            Next
            gfx.DrawLine(XPens.Gray, left, y + lineHeight, left + widths.Sum(), y + lineHeight)
        End Sub

        ''' <summary>Gives PDFsharp DejaVu Sans from /usr/share/fonts for every font it asks for.</summary>
        Private Class DiskFontResolver
            Implements IFontResolver

            Private Const Folder As String = "/usr/share/fonts/truetype/dejavu/"

            Public Function ResolveTypeface(familyName As String, isBold As Boolean, isItalic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
                Return New FontResolverInfo(If(isBold, "DejaVuSans-Bold", "DejaVuSans"))
            End Function

            Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
                Return File.ReadAllBytes(Folder & faceName & ".ttf")
            End Function
        End Class
    End Class

End Namespace
