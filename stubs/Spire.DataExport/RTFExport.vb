' Stands in for Spire.DataExport's RTFExport: writes the result as an RTF table in the given fonts.
Imports System.IO
Imports System.Text
Imports Spire.DataExport.Common

Namespace Spire.DataExport.RTF

    Public Enum RtfTextAlignment
        Center = 1
    End Enum

    ''' <summary>
    ''' The stub never reads Alignment, so every cell comes out left-aligned, while Spire.DataExport
    ''' applies the style's alignment.
    ''' </summary>
    Public Class RtfStyle
        Public Property Font As Font
        Public Property Alignment As RtfTextAlignment
    End Class

    Public Class RTFOptions
        Public Property DataStyle As New RtfStyle()
        Public Property FooterStyle As New RtfStyle()
        Public Property HeaderStyle As New RtfStyle()
        Public Property TitleStyle As New RtfStyle()
    End Class

    Public Class RTFExport
        Inherits ExportBase

        Public Property RTFOptions As New RTFOptions()

        ''' <summary>A table with the column names in HeaderStyle and the rows in DataStyle,
        ''' its columns of equal width across the text width of a Letter page.</summary>
        Protected Overrides Sub WriteFile(table As DataTable)
            Dim columns = table.Columns.Cast(Of DataColumn)().ToList()
            Dim rtf As New StringBuilder()
            rtf.Append("{\rtf1\ansi\ansicpg1252\deff0{\fonttbl")
            rtf.Append("{\f0\fswiss " & Escape(FontName(RTFOptions.DataStyle.Font)) & ";}")
            rtf.Append("{\f1\fswiss " & Escape(FontName(RTFOptions.HeaderStyle.Font)) & ";}}").AppendLine()
            Dim rowStart As New StringBuilder("\trowd\trgaph70")
            Dim width As Integer = 8640 \ Math.Max(1, columns.Count)
            For i As Integer = 1 To columns.Count
                rowStart.Append("\clbrdrt\brdrs\clbrdrl\brdrs\clbrdrb\brdrs\clbrdrr\brdrs\cellx" & (i * width))
            Next
            AppendRow(rtf, rowStart.ToString(), 1, RTFOptions.HeaderStyle.Font, columns.Select(Function(c) c.ColumnName))
            For Each row As DataRow In table.Rows
                AppendRow(rtf, rowStart.ToString(), 0, RTFOptions.DataStyle.Font, columns.Select(Function(c) FormatValue(row, c)))
            Next
            rtf.Append("\pard\par}")
            File.WriteAllText(FileName, rtf.ToString(), Encoding.ASCII)
        End Sub

        Private Shared Sub AppendRow(rtf As StringBuilder, rowStart As String, fontIndex As Integer, font As Font, cells As IEnumerable(Of String))
            Dim format As String = "\f" & fontIndex & "\fs" & If(font Is Nothing, 20, CInt(Math.Round(font.SizeInPoints * 2))) & If(font IsNot Nothing AndAlso font.Bold, "\b", "\b0") & " "
            rtf.Append(rowStart).AppendLine()
            For Each text As String In cells
                rtf.Append("\pard\intbl\plain" & format & Escape(text) & "\cell").AppendLine()
            Next
            rtf.Append("\row").AppendLine()
        End Sub

        Private Shared Function FontName(font As Font) As String
            Return If(font Is Nothing, "Arial", font.OriginalFontName)
        End Function

        ''' <summary>RTF text: \ { } escaped, line breaks as \line, all but ASCII as \uN?.</summary>
        Private Shared Function Escape(text As String) As String
            Dim result As New StringBuilder()
            For Each c As Char In text.Replace(vbCrLf, vbLf)
                Select Case c
                    Case "\"c, "{"c, "}"c : result.Append("\"c).Append(c)
                    Case ControlChars.Lf, ControlChars.Cr : result.Append("\line ")
                    Case Else
                        If AscW(c) < 128 Then result.Append(c) Else result.Append("\u" & CShort(AscW(c) - If(AscW(c) > 32767, 65536, 0)) & "?")
                End Select
            Next
            Return result.ToString()
        End Function
    End Class

End Namespace
