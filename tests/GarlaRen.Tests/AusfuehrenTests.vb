' J2 (run a select) and J3 (run change batches).
Imports FastColoredTextBoxNS
Imports Xunit

<Collection("PlugIn")>
Public Class AusfuehrenTests
    Private ReadOnly U As Umgebung

    ''' <summary>
    ''' The Umgebung fixture is shared across the "PlugIn" collection, so each new test instance
    ''' signs user 1 in again with AdminRechte; this undoes any login that an earlier test changed
    ''' through Anmelden.
    ''' </summary>
    Public Sub New(u As Umgebung)
        Me.U = u
        u.Anmelden(1, Umgebung.AdminRechte)
    End Sub

    Private Function Ergebnis(p As GarlaRen.DatenExportMain) As Label
        Return Ctl(Of Label)(p, "lbErgebnis")
    End Function

    <Fact>
    Public Sub J2_Select_fuellt_das_Grid_ohne_Binaerspalten()
        Dim p = U.Starte()
        ' The literal column bild is the binary one in this select, and the next assertion expects
        ' the grid's table to keep only id and name, in their select order.
        Ctl(Of FastColoredTextBox)(p, "tbsql").Text = "select id, name, X'0102' as bild from ixuser order by id"
        Klick(p, "cmdAusfuehren_Click")
        Dim dt = DirectCast(Ctl(Of DataGridView)(p, "dgStamm").DataSource, DataTable)
        Assert.Equal({"id", "name"}, dt.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
        Assert.Equal("admin", dt.Rows(0)("name"))
        ' The count in the label is the number of result rows, here the three ixuser rows, and row
        ' 0 by id is admin.
        Assert.Equal("3 Ergebnisse", Ergebnis(p).Text)
    End Sub

    <Fact>
    Public Sub J2_Nur_der_markierte_Text_laeuft_mit_Strg_R()
        Dim p = U.Starte()
        Dim tb = Ctl(Of FastColoredTextBox)(p, "tbsql")
        tb.Text = "select * from ixuser" & vbCrLf & "select name from ixgroup where id = 2"
        ' The selection runs from the start of the second line to the end of the text, so it
        ' covers only the ixgroup statement and not the select on ixuser above it.
        tb.SelectionStart = tb.Text.IndexOf("select name")
        tb.SelectionLength = tb.Text.Length - tb.SelectionStart
        Rufe(p, "tbSql_KeyDown", tb, New KeyEventArgs(Keys.Control Or Keys.R))
        Dim dt = DirectCast(Ctl(Of DataGridView)(p, "dgStamm").DataSource, DataTable)
        ' Single proves that only the selected statement ran on Ctrl+R: the grid holds just the
        ' ixgroup row with id 2, not the ixuser rows.
        Assert.Equal("Vertrieb", dt.Rows.Cast(Of DataRow).Single()("name"))
    End Sub

    <Fact>
    Public Sub J2_Leerer_Editor_Fehler_und_fehlendes_Recht_melden_sich_rot()
        Dim p = U.Starte()
        Dim tb = Ctl(Of FastColoredTextBox)(p, "tbsql")
        tb.Text = ""
        Klick(p, "cmdAusfuehren_Click")
        Assert.Equal("Kein gültiges SQL-Statement", Ergebnis(p).Text)
        Assert.Equal(Color.Red, Ergebnis(p).ForeColor)

        tb.Text = "select * from gibtsnicht"
        Klick(p, "cmdAusfuehren_Click")
        ' A failing select reports "Fehler " followed by text that names the unknown table, and it
        ' leaves the grid without a data source rather than showing an old or empty result.
        Assert.StartsWith("Fehler ", Ergebnis(p).Text)
        Assert.Contains("gibtsnicht", Ergebnis(p).Text)
        Assert.Null(Ctl(Of DataGridView)(p, "dgStamm").DataSource)

        ' User 3 gets no rights, and a fresh plug-in is started after the login changes before the
        ' refusals are checked.
        U.Anmelden(3, {})
        p = U.Starte()
        Ctl(Of FastColoredTextBox)(p, "tbsql").Text = "select * from ixuser"
        Klick(p, "cmdAusfuehren_Click")
        Assert.Equal("Keine Berechtigung zum Ausführen des Select Statements", Ergebnis(p).Text)
        Assert.Equal(Color.Red, Ergebnis(p).ForeColor)
        ' Change-batch mode checks its own right and reports it with its own message, separate
        ' from the select right.
        Ctl(Of RadioButton)(p, "radExecutes").Checked = True
        Klick(p, "cmdAusfuehren_Click")
        Assert.Equal("Keine Berechtigung zum Ausführen des ExecuteSQL", Ergebnis(p).Text)
    End Sub

    <Fact>
    Public Sub J3_Batches_getrennt_durch_GO_laufen_alle_nacheinander()
        Dim p = U.Starte()
        Ctl(Of RadioButton)(p, "radExecutes").Checked = True
        ' The GO separators differ in case and surrounding spaces, and both must split, which
        ' gives three batches: the create, the two inserts, and the update.
        Ctl(Of FastColoredTextBox)(p, "tbsql").Text = "create table j3 (id int)" & vbCrLf & " go " & vbCrLf &
            "insert into j3 (id) values (1)" & vbCrLf & "insert into j3 (id) values (2)" & vbCrLf & "GO" & vbCrLf &
            "update j3 set id = id + 10"
        Klick(p, "cmdAusfuehren_Click")
        ' The test waits for the label instead of reading it right after the click; the label ends
        ' with the row count of the last batch, the update of the two inserted rows.
        WarteBis(Function() Ergebnis(p).Text = "2 Zeile(n) betroffen")
        Assert.Null(Ctl(Of DataGridView)(p, "dgStamm").DataSource)
        ' Values 1 and 2 plus 10 give 11 and 12, which shows that the batches ran in their order:
        ' the table before the inserts, and the inserts before the update.
        Assert.Equal({11, 12}, U.Ds.RunQuery("select id from j3 order by id").Rows.Cast(Of DataRow).Select(Function(r) CInt(r("id"))))
    End Sub

    <Fact>
    Public Sub J3_Fehler_im_Batch_zeigt_die_Meldung_des_Servers()
        Dim p = U.Starte()
        Ctl(Of RadioButton)(p, "radExecutes").Checked = True
        Ctl(Of FastColoredTextBox)(p, "tbsql").Text = "update gibtsnicht set a = 1"
        Dim texte = MitDialogen(Sub()
                                    Klick(p, "cmdAusfuehren_Click")
                                    ' Ctl reads m_OffeneBatches here, and the wait ends once it
                                    ' reaches 0, so the assertions run only after the failing
                                    ' batch has finished.
                                    WarteBis(Function() Ctl(Of Integer)(p, "m_OffeneBatches") = 0)
                                End Sub)
        Assert.Contains("gibtsnicht", Ergebnis(p).Text)
        ' The server's message must reach both the result label and one of the dialog texts that
        ' MitDialogen collected.
        Assert.Contains(texte, Function(t) t.Contains("gibtsnicht"))
    End Sub
End Class
