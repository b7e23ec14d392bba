' J10 (browse tables and views), J11 (export the result) and J12 (copy the result).
Imports System.IO
Imports FastColoredTextBoxNS
Imports GarlaRen
Imports Xunit

''' <summary>
''' Shares the collection database, so the view created below stays there for later tests.
''' </summary>
<Collection("PlugIn")>
Public Class TabellenTests
    Private ReadOnly U As Umgebung

    Public Sub New(u As Umgebung)
        Me.U = u
        u.Anmelden(1, Umgebung.AdminRechte)
    End Sub

    ''' <summary>
    ''' Returns the DataTable bound to dgStamm. DirectCast throws if the grid is bound to anything
    ''' else.
    ''' </summary>
    Private Shared Function Grid(p As DatenExportMain) As DataTable
        Return DirectCast(Ctl(Of DataGridView)(p, "dgStamm").DataSource, DataTable)
    End Function

    <Fact>
    Public Sub J10_Tabellen_Spalten_und_Sichten_anzeigen_abfragen_und_aendern()
        ' The view gives the views branch of the tree an entry to select and alter.
        U.Ds.ExcecuteNonQuery("create view v_j10 as select id, name from ixgroup")
        Dim p = U.Starte()
        Dim reiter = Ctl(Of TabControl)(p, "TabControl1")
        reiter.SelectedTab = Ctl(Of TabPage)(p, "TabPage2")
        Dim trv = Ctl(Of TreeView)(p, "trv_tabellen")
        ' Node 0 holds the tables under a single dbo schema, and node 1 holds the views.
        Dim dbo = trv.Nodes(0).Nodes.Cast(Of TreeNode).Single()
        Assert.Equal("dbo", dbo.Text)
        Dim ixgroup = dbo.Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "ixgroup")
        Assert.Equal({"id", "name"}, ixgroup.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        Dim sicht = trv.Nodes(1).Nodes.Cast(Of TreeNode).Single().Nodes.Cast(Of TreeNode).Single(Function(n) n.Text = "v_j10")

        Dim tbsql = Ctl(Of FastColoredTextBox)(p, "tbsql")
        ' With a column node selected, show-all builds a query over every column of its table,
        ' each in brackets. The table node gets a top-100 query with bare names instead.
        trv.SelectedNode = ixgroup.Nodes(1)
        Klick(p, "cmnAlleAnzeigen_Click")
        Assert.Equal("select [id],[name]" & vbCrLf & " from ixgroup", tbsql.Text)
        Assert.Equal(3, Grid(p).Rows.Count)
        trv.SelectedNode = ixgroup
        Klick(p, "cmnu100Anzeigen_Click")
        Assert.Equal("select top 100 id,name" & vbCrLf & " from ixgroup", tbsql.Text)
        Assert.Equal(3, Grid(p).Rows.Count)

        trv.SelectedNode = sicht
        ' The ALTER text of the view switches the kind to executes, so the edited text is run as a
        ' statement.
        Klick(p, "AlterStatementAnzeigenToolStripMenuItem_Click")
        Assert.True(Ctl(Of RadioButton)(p, "radExecutes").Checked)
        Assert.StartsWith("ALTER VIEW v_j10", tbsql.Text, StringComparison.OrdinalIgnoreCase)
        tbsql.Text = tbsql.Text.Replace("select id, name", "select name")
        Klick(p, "cmdAusfuehren_Click")
        ' The result label is filled only after further message-loop work, so the test pumps
        ' messages until it reports affected rows. Only then does the view show just the name
        ' column.
        WarteBis(Function() Ctl(Of Label)(p, "lbErgebnis").Text.EndsWith("Zeile(n) betroffen"))
        Assert.Equal({"name"}, U.Ds.RunQuery("select * from v_j10").Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))

        ' "select  from " has two spaces, and caret 7 sits between them. Leave records the caret,
        ' and dropping a column node inserts its bare name there. Dropping the table at the end
        ' inserts "[ixgroup]", giving "select name from [ixgroup]".
        tbsql.Text = "select  from "
        tbsql.SelectionStart = 7
        Rufe(p, "tbsql_Leave", tbsql, EventArgs.Empty)
        Rufe(p, "tbsql_DragDrop", tbsql, New DragEventArgs(New DataObject(ixgroup.Nodes(1)), 0, 0, 0, DragDropEffects.Move, DragDropEffects.Move))
        tbsql.SelectionStart = tbsql.Text.Length
        Rufe(p, "tbsql_Leave", tbsql, EventArgs.Empty)
        Rufe(p, "tbsql_DragDrop", tbsql, New DragEventArgs(New DataObject(ixgroup), 0, 0, 0, DragDropEffects.Move, DragDropEffects.Move))
        Assert.Equal("select name from [ixgroup]", tbsql.Text)
    End Sub

    <Fact>
    Public Sub J11_Export_in_alle_sieben_Formate()
        Dim p = U.Starte()
        Dim ordner = Path.Combine(U.Ordner(), "export")
        Directory.CreateDirectory(ordner)
        ' Each export takes its file name from this box and swaps the placeholder extension. The
        ' folder chooser is answered with Cancel, so the box keeps its text.
        Ctl(Of TextBox)(p, "tbFolderAusgabe").Text = ordner & "\Export.xxx"
        MitDialogen(Sub() Klick(p, "cmdFolderAuswahl_Click"))
        Assert.Equal(ordner & "\Export.xxx", Ctl(Of TextBox)(p, "tbFolderAusgabe").Text)
        ' Exporting before any query has run only shows this message.
        Assert.Equal({"Zuerst bitte das SQL-Ausführen."}, MitDialogen(Sub() Klick(p, "cmdCSV_Click")))

        Ctl(Of FastColoredTextBox)(p, "tbsql").Text = "select id, name from ixuser order by id"
        Klick(p, "cmdAusfuehren_Click")
        ' Each of the seven exports must finish without any message box.
        For Each handler In {"cmdExportPDF_Click", "cmdExportXLS_Click", "cmdCSV_Click", "cmdXML_Click", "cmdRTF_Click", "cmdHTML_Click", "cmdSQL_Click"}
            Assert.Empty(MitDialogen(Sub() Klick(p, handler)))
        Next
        Dim datei = Function(ext As String) Path.Combine(ordner, "Export." & ext)
        ' The CSV uses semicolons and has a header line of column names, followed by one line per
        ' row in id order.
        Assert.Equal({"id;name", "1;admin", "2;meier", "3;schulz"}, File.ReadAllLines(datei("csv")))
        Dim ds As New DataSet
        ds.ReadXml(datei("xml"))
        Assert.Equal("schulz", ds.Tables(0).Rows(2)("name"))
        Using xls = File.OpenRead(datei("xls"))
            ' NPOI's HSSF reads the legacy xls format. Sheet row 2 is the second data row after
            ' the header.
            Dim mappe As New NPOI.HSSF.UserModel.HSSFWorkbook(xls)
            Assert.Equal("meier", mappe.GetSheetAt(0).GetRow(2).GetCell(1).StringCellValue)
        End Using
        Assert.StartsWith("%PDF", File.ReadAllText(datei("pdf")))
        Assert.StartsWith("{\rtf", File.ReadAllText(datei("rtf")))
        Assert.Contains("meier", File.ReadAllText(datei("rtf")))
        Assert.Contains("<td>schulz</td>", File.ReadAllText(datei("html")))
        Dim skript = File.ReadAllText(datei("sql"))
        Assert.Contains("INSERT INTO ixuser (id, name)", skript)
        Assert.Contains("'admin'", skript)
        ' The SQL script holds one INSERT per row and ends with COMMIT.
        Assert.EndsWith("COMMIT", skript.TrimEnd())
    End Sub

    <Fact>
    Public Sub J12_Ergebnis_in_die_Zwischenablage()
        Dim p = U.Starte()
        Ctl(Of FastColoredTextBox)(p, "tbsql").Text = "select id, name from ixgroup where id < 3 order by id"
        Klick(p, "cmdAusfuehren_Click")
        Assert.Equal({"Speichern in die Zwischenablage war efolgreich."}, MitDialogen(Sub() Klick(p, "table2Clipboard_Click")))
        ' The clipboard text has upper-case column names, a blank line after the header, and a
        ' trailing semicolon on each row. The filter id < 3 leaves two rows.
        Assert.Equal("ID;NAME" & vbCrLf & vbCrLf & "1;Administratoren;" & vbCrLf & "2;Vertrieb;" & vbCrLf, Clipboard.GetText())
    End Sub
End Class
