' J7 (keep categories and statements), J8 (move a statement) and J15 (store a free statement).
Imports GarlaRen
Imports Xunit

<Collection("PlugIn")>
Public Class BaumTests
    Private ReadOnly U As Umgebung

    ''' <summary>
    ''' Each test starts from an admin login on the shared fixture, whatever login an earlier test
    ''' left.
    ''' </summary>
    Public Sub New(u As Umgebung)
        Me.U = u
        u.Anmelden(1, Umgebung.AdminRechte)
    End Sub

    Private Shared Function Baum(p As DatenExportMain) As TreeView
        Return Ctl(Of TreeView)(p, "trv1")
    End Function

    ''' <summary>Types the name into the node's label editor and ends the edit, as the user does.</summary>
    Private Shared Sub Umbenennen(p As DatenExportMain, knoten As TreeNode, name As String)
        Baum(p).LabelEdit = True
        ' BeginEdit is skipped for a node that is already being edited, as nodes just added by
        ' add_kat and add_sql are.
        If Not knoten.IsEditing Then knoten.BeginEdit()
        ' edit_text_box is a non-public field of the TreeView implementation in use; if it is
        ' absent, GetField returns Nothing and the next line fails.
        Dim editor = GetType(TreeView).GetField("edit_text_box", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        CType(editor.GetValue(Baum(p)), TextBox).Text = name
        ' EndEdit(False) commits the typed text rather than cancelling it, which is what lets the
        ' plug-in check and store the new name.
        knoten.EndEdit(False)
    End Sub

    <Fact>
    Public Sub J7_Kategorie_und_SQL_anlegen_benennen_und_loeschen()
        Dim p = U.Starte()
        Rufe(p, "trv1_MouseClick", Baum(p), New MouseEventArgs(MouseButtons.Left, 1, 5, Baum(p).Height - 5, 0))
        Baum(p).SelectedNode = Baum(p).Nodes(0)
        ' add_kat adds the category under root node 0, selects it and leaves it in edit mode with
        ' the text "__".
        Klick(p, "add_kat_Click")
        Dim kat = Baum(p).SelectedNode
        Assert.Equal("__", kat.Text)
        Assert.True(kat.IsEditing)
        Umbenennen(p, kat, "J7 Kategorie")
        ' The node's Name is the autoid of its row, so the renamed text can be read back from
        ' t_daten_export_kategorie.
        Assert.Equal("J7 Kategorie", U.Ds.GetValue("select kategorie from t_daten_export_kategorie where autoid=" & kat.Name, "kategorie"))

        Dim tbsql = Ctl(Of FastColoredTextBoxNS.FastColoredTextBox)(p, "tbsql")
        tbsql.Text = "select 1"
        Klick(p, "add_sql_Click")
        ' Adding a statement keeps the editor's text, and the new node is a child of the selected
        ' category.
        Assert.Equal("select 1", tbsql.Text)
        Dim sql = Baum(p).SelectedNode
        Assert.Equal("__", sql.Text)
        Assert.Same(kat, sql.Parent)
        Umbenennen(p, sql, "J7 SQL")
        ' Closed and opened again, the tab carries the new name.
        Klick(p, "cmnClose_Click")
        ' Selecting kat first makes selecting sql a real change of selection, which reopens the
        ' closed tab; setting the same node again would change nothing.
        Baum(p).SelectedNode = kat
        Baum(p).SelectedNode = sql
        Assert.Equal("J7 SQL", Ctl(Of TabControl)(p, "TabSQL").SelectedTab.Text)
        Dim dt = DBLayer.GetSQLsByKategorie(U.Ds, CInt(kat.Name))
        Assert.Equal("J7 SQL", dt.Rows.Cast(Of DataRow).Single()("beschreibung"))

        ' The statement is assigned to group 2, so that the deletion below runs with an assignment
        ' present.
        U.Ds.ExcecuteNonQuery("insert into t_daten_export_zuw (sqlid, grpid) values (" & sql.Name & ", 2)")
        Baum(p).SelectedNode = sql
        Ctl(Of TabControl)(p, "TabSQL").SelectedIndex = 0
        Assert.Equal({"Wollen Sie das SQL-Statement wirklich löschen?"}, MitDialogen(Sub() Klick(p, "cmsSqlDel_Click")))
        ' Deleting asks for exactly one confirmation, and only the tab titled "SQL" remains
        ' afterwards.
        Assert.Equal({"SQL"}, Ctl(Of TabControl)(p, "TabSQL").TabPages.Cast(Of TabPage).Select(Function(t) t.Text))
        Assert.Equal(0, DBLayer.GetSQLsByKategorie(U.Ds, CInt(kat.Name)).Rows.Count)
        ' The category node is looked up again by its key instead of reusing kat.
        Dim katNeu = Baum(p).Nodes(0).Nodes(kat.Name)
        Assert.Equal(0, katNeu.Nodes.Count)

        Dim sqlId = DBLayer.InsertSQL(U.Ds, "J7 Zweites", CInt(kat.Name))
        U.Ds.ExcecuteNonQuery("insert into t_daten_export_zuw (sqlid, grpid) values (" & sqlId & ", 2)")
        Baum(p).SelectedNode = katNeu
        ' The confirmation texts are not checked here. Deleting the category must remove the
        ' category row, its statements and their group assignments, as the three queries below
        ' check.
        MitDialogen(Sub() Klick(p, "delKat_Click"))
        Assert.Null(Baum(p).Nodes(0).Nodes(kat.Name))
        Assert.Equal(0, U.Ds.RunQuery("select * from t_daten_export_kategorie where autoid=" & kat.Name).Rows.Count)
        Assert.Equal(0, U.Ds.RunQuery("select * from t_daten_export where kategorieid=" & kat.Name).Rows.Count)
        Assert.Equal(0, U.Ds.RunQuery("select * from t_daten_export_zuw where sqlid=" & sqlId).Rows.Count)
    End Sub

    <Fact>
    Public Sub J7_Leere_Namen_und_Sonderzeichen_werden_abgelehnt()
        Dim katId = DBLayer.InsertKategorie(U.Ds, "J7 Bleibt")
        Dim p = U.Starte()
        Dim kat = Baum(p).Nodes(0).Nodes(katId.ToString())
        For Each name In {"a@b", "a.b", "a,b", "a!b"}
            ' Each of @ . , ! is refused with the same message, and the empty name has a message
            ' of its own; after all five attempts the stored name is still "J7 Bleibt".
            Assert.Equal({"Ungültiges Zeichen '@','.', ',', '!'"}, MitDialogen(Sub() Umbenennen(p, kat, name)))
        Next
        Assert.Equal({"Eintrag darf nicht leer sein."}, MitDialogen(Sub() Umbenennen(p, kat, "")))
        Assert.Equal("J7 Bleibt", U.Ds.GetValue("select kategorie from t_daten_export_kategorie where autoid=" & katId, "kategorie"))
    End Sub

    <Fact>
    Public Sub J8_SQL_auf_andere_Kategorie_ziehen()
        Dim von = DBLayer.InsertKategorie(U.Ds, "J8 Von")
        Dim nach = DBLayer.InsertKategorie(U.Ds, "J8 Nach")
        ' The rows are made before Starte so the tree loads them, and nodes are keyed by their
        ' autoid as a string.
        Dim sqlId = DBLayer.InsertSQL(U.Ds, "J8 SQL", von)
        Dim p = U.Starte()
        Dim trv = Baum(p)
        ' Expanding root lets the category nodes lay out, so ziel.Bounds gives a real place to
        ' drop on.
        trv.Nodes(0).Expand()
        Dim ziel = trv.Nodes(0).Nodes(nach.ToString())
        Dim knoten = trv.Nodes(0).Nodes(von.ToString()).Nodes(sqlId.ToString())
        ' DragEventArgs takes screen coordinates, hence PointToScreen; the offset of 2 puts the
        ' point inside the target node.
        Dim punkt = trv.PointToScreen(New Point(ziel.Bounds.X + 2, ziel.Bounds.Y + 2))
        ' The effect starts as None and Move is the only allowed effect, so DragOver has to set
        ' Move itself.
        Dim e As New DragEventArgs(New DataObject(knoten), 0, punkt.X, punkt.Y, DragDropEffects.Move, DragDropEffects.None)
        Rufe(p, "TreeView1_DragOver", trv, e)
        Assert.Equal(DragDropEffects.Move, e.Effect)
        Dim leer = trv.PointToScreen(New Point(5, trv.Height - 5))
        Dim ueberLeer As New DragEventArgs(New DataObject(knoten), 0, leer.X, leer.Y, DragDropEffects.Move, DragDropEffects.None)
        Rufe(p, "TreeView1_DragOver", trv, ueberLeer)
        ' Over the empty spot low in the tree there is no category to drop on, and the effect
        ' stays None.
        Assert.Equal(DragDropEffects.None, ueberLeer.Effect)
        ' The drop reuses e, whose point lies over the target category.
        Rufe(p, "TreeView1_DragDrop", trv, e)

        Assert.Equal(nach, CInt(U.Ds.GetValue("select kategorieid from t_daten_export where autoid=" & sqlId, "kategorieid")))
        ' A fresh start rebuilds the tree from the database, which proves the move was stored and
        ' not only shown in the tree.
        p = U.Starte()
        Assert.NotNull(Baum(p).Nodes(0).Nodes(nach.ToString()).Nodes(sqlId.ToString()))
        Assert.Null(Baum(p).Nodes(0).Nodes(von.ToString()).Nodes(sqlId.ToString()))
    End Sub

    <Fact>
    Public Sub J15_Freie_Eingabe_zaehlt_numerisch_weiter()
        Assert.True(DBLayer.InsertFeieEingabe(U.Ds, "select 1", True))
        Assert.True(DBLayer.InsertFeieEingabe(U.Ds, "update x set a = 1", False))
        Dim kats = U.Ds.RunQuery("select autoid from t_daten_export_kategorie where kategorie='Freie Eingabe'")
        ' Single shows that two free statements share one "Freie Eingabe" category, and the third
        ' argument is stored as IsSelectStatement.
        Dim katId = CInt(kats.Rows.Cast(Of DataRow).Single()("autoid"))
        Dim dt = DBLayer.GetSQLsByKategorie(U.Ds, katId)
        Assert.Equal({"Freies SQL_1", "Freies SQL_2"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r("beschreibung").ToString()))
        Assert.Equal({"select 1", "update x set a = 1"}, dt.Rows.Cast(Of DataRow).Select(Function(r) r("sqlstatement").ToString()))
        Assert.Equal({True, False}, dt.Rows.Cast(Of DataRow).Select(Function(r) CBool(r("IsSelectStatement"))))

        ' 10 follows 9 although "10" sorts before "9" as text.
        DBLayer.UpdateNodeLevel2(U.Ds, "Freies SQL_9", CInt(dt.Rows(0)("autoid")))
        DBLayer.UpdateNodeLevel2(U.Ds, "Freies SQL_10", CInt(dt.Rows(1)("autoid")))
        ' After the renames to 9 and 10 the next name is Freies SQL_11, which is the numeric
        ' highest plus 1; a count of the rows would have given 3.
        DBLayer.InsertFeieEingabe(U.Ds, "select 11", True)
        Assert.Equal("select 11", U.Ds.GetValue("select sqlstatement from t_daten_export where beschreibung='Freies SQL_11'", "sqlstatement"))
    End Sub
End Class
