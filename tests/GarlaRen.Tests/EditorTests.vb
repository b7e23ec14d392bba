' J4 (open stored statements), J5 (save), J6 (close tabs), J9 (comment lines) and J13 (font, import).
Imports FastColoredTextBoxNS
Imports GarlaRen
Imports Xunit

''' <summary>
''' The "PlugIn" collection gives every test class one shared Umgebung, and so one database, and
''' runs these classes one after another. Each test therefore creates its own category and
''' statements under names that no other test uses.
''' </summary>
<Collection("PlugIn")>
Public Class EditorTests
    Private ReadOnly U As Umgebung

    ''' <summary>
    ''' xUnit builds a new instance for each test, so this signs in as user 1 with the admin
    ''' policies before every test. A test in another class that signed in as a plain or read-only
    ''' user cannot carry its rights into this one.
    ''' </summary>
    Public Sub New(u As Umgebung)
        Me.U = u
        u.Anmelden(1, Umgebung.AdminRechte)
    End Sub

    ''' <summary>
    ''' A stored statement takes two calls. The first InsertSQL adds the entry for name under the
    ''' category and returns its id. The second stores the text and the select flag under that same
    ''' id, which the tree later uses as the node key.
    ''' </summary>
    Private Function Statement(katId As Integer, name As String, text As String, isSelect As Boolean) As Integer
        Dim id = DBLayer.InsertSQL(U.Ds, name, katId)
        DBLayer.InsertSQL(U.Ds, katId, text, name, id, True, isSelect)
        Return id
    End Function

    ''' <summary>
    ''' A statement is opened by selecting its node, found by path: root, then the category keyed by
    ''' katId as text, then the statement keyed by sqlId. A missing key makes the string indexer
    ''' return Nothing, so the next .Nodes throws.
    ''' </summary>
    Private Shared Sub Oeffne(p As DatenExportMain, katId As Integer, sqlId As Integer)
        Dim trv = Ctl(Of TreeView)(p, "trv1")
        trv.SelectedNode = trv.Nodes(0).Nodes(katId.ToString()).Nodes(sqlId.ToString())
    End Sub

    Private Shared Function Tabs(p As DatenExportMain) As TabControl
        Return Ctl(Of TabControl)(p, "TabSQL")
    End Function

    ''' <summary>
    ''' Single requires the selected tab to hold exactly one FastColoredTextBox. It throws on a tab
    ''' with none or with several.
    ''' </summary>
    Private Shared Function Editor(p As DatenExportMain) As FastColoredTextBox
        Return Tabs(p).SelectedTab.Controls.OfType(Of FastColoredTextBox).Single()
    End Function

    ''' <summary>
    ''' Reads the stored text by autoid straight from t_daten_export, so the asserts check what was
    ''' saved and not what the editor shows.
    ''' </summary>
    Private Function Gespeichert(sqlId As Integer) As String
        Return U.Ds.GetValue("select sqlstatement from t_daten_export where autoid=" & sqlId, "sqlstatement").ToString()
    End Function

    <Fact>
    Public Sub J4_Statement_oeffnet_einen_Tab_und_setzt_die_Art()
        Dim kat = DBLayer.InsertKategorie(U.Ds, "J4")
        Dim sel = Statement(kat, "J4 Select", "select * from ixuser", True)
        Dim upd = Statement(kat, "J4 Update", "update ixuser set name = name", False)
        ' The plug-in is started only after the rows are inserted, so its tree already lists them.
        Dim p = U.Starte()

        Oeffne(p, kat, sel)
        Assert.Equal("J4 Select", Tabs(p).SelectedTab.Text)
        Assert.Equal("select * from ixuser", Editor(p).Text)
        ' The update statement was stored with isSelect False, so opening it must switch the kind
        ' to the executes radio button.
        Oeffne(p, kat, upd)
        Assert.True(Ctl(Of RadioButton)(p, "radExecutes").Checked)
        ' Opening an already open statement selects its existing tab instead of adding one. The
        ' tabs stay the fixed SQL tab plus the two statements, and the kind switches back to
        ' select.
        Oeffne(p, kat, sel)
        Assert.Equal({"SQL", "J4 Select", "J4 Update"}, Tabs(p).TabPages.Cast(Of TabPage).Select(Function(t) t.Text))
        Assert.Equal("J4 Select", Tabs(p).SelectedTab.Text)
        Assert.True(Ctl(Of RadioButton)(p, "radSelect").Checked)
    End Sub

    <Fact>
    Public Sub J5_Speichern_mit_Frage_mit_Strg_S_und_neues_SQL_aus_dem_SQL_Tab()
        Dim kat = DBLayer.InsertKategorie(U.Ds, "J5")
        Dim sqlId = Statement(kat, "J5 Alt", "select 1", True)
        Dim p = U.Starte()
        Oeffne(p, kat, sqlId)
        Editor(p).Text = "update ixuser set name = name"
        ' Editing the text marks the tab as changed by appending " *" to its title.
        Assert.Equal("J5 Alt *", Tabs(p).SelectedTab.Text)
        Ctl(Of RadioButton)(p, "radExecutes").Checked = True
        ' MitDialogen answers the Yes/No question with its default Yes and the success box with
        ' OK. It returns both texts in the order they appeared.
        Assert.Equal({"Wollen Sie alle Änderungen in den SQL-Statements speichern?", "Speichern erfolgreich"}, MitDialogen(Sub() Klick(p, "cmdSave_Click")))
        Assert.Equal("update ixuser set name = name", Gespeichert(sqlId))
        Assert.False(CBool(U.Ds.GetValue("select IsSelectStatement from t_daten_export where autoid=" & sqlId, "IsSelectStatement")))
        Assert.Equal("J5 Alt", Tabs(p).SelectedTab.Text)

        Editor(p).Text = "select 2"
        Dim tbsql = Ctl(Of FastColoredTextBox)(p, "tbsql")
        ' Ctrl+S is sent by calling the KeyDown handler directly with tbsql as sender. Unlike the
        ' save button, it saves without asking, so only the success box appears.
        Assert.Equal({"Speichern erfolgreich"}, MitDialogen(Sub() Rufe(p, "tbSql_KeyDown", tbsql, New KeyEventArgs(Keys.Control Or Keys.S))))
        Assert.Equal("select 2", Gespeichert(sqlId))
        Klick(p, "cmnClose_Click")
        ' Selecting the root first means the next Oeffne changes the selection again, so the
        ' statement is reopened from the database. Setting SelectedNode to the node already
        ' selected raises no selection event.
        Ctl(Of TreeView)(p, "trv1").SelectedNode = Ctl(Of TreeView)(p, "trv1").Nodes(0)
        Oeffne(p, kat, sqlId)
        Assert.Equal("select 2", Editor(p).Text)

        ' Index 0 is the fixed SQL tab. Saving from it goes through FAuswahlKategorie, where a
        ' name and category are chosen for a new statement.
        Tabs(p).SelectedIndex = 0
        tbsql.Text = "select 3"
        ' The category form goes to bedienen, which fills it and confirms. The success box after
        ' it is answered separately and is the only text returned.
        Dim texte = MitDialogen(Sub() Klick(p, "cmnSpeichern_Click"),
                                Sub(f)
                                    Ctl(Of TextBox)(f, "tbName").Text = "J5 Neu"
                                    Ctl(Of ComboBox)(f, "cmbKategorie").SelectedValue = kat
                                    Ctl(Of Button)(f, "cmdAuswahl").PerformClick()
                                End Sub)
        Assert.Equal({"Speichern erfolgreich"}, texte)
        ' The handler returns no id, so the new row is looked up by description and category.
        Dim neu = CInt(U.Ds.GetValue("select autoid from t_daten_export where beschreibung='J5 Neu' and kategorieid=" & kat, "autoid"))
        Assert.Equal("select 3", Gespeichert(neu))
        Assert.NotNull(Ctl(Of TreeView)(p, "trv1").Nodes(0).Nodes(kat.ToString()).Nodes(neu.ToString()))
    End Sub

    <Fact>
    Public Sub J5_Ohne_Namen_wird_nicht_gespeichert()
        ' The form is shown modeless so the handler can be called directly. With an empty name it
        ' shows the message and leaves DialogResult at None, so the form would stay open.
        Using f As New FAuswahlKategorie(U.Ds)
            f.Show()
            Assert.Equal({"Bitte füllen Sie einen Namen für das SQL-Statement aus"}, MitDialogen(Sub() Klick(f, "cmdAuswahl_Click")))
            Assert.Equal(DialogResult.None, f.DialogResult)
        End Using
    End Sub

    <Fact>
    Public Sub J6_Tabs_schliessen_fragt_bei_Aenderungen_und_SQL_bleibt()
        Dim kat = DBLayer.InsertKategorie(U.Ds, "J6")
        Dim a = Statement(kat, "J6 A", "select 1", True)
        Dim b = Statement(kat, "J6 B", "select 2", True)
        Dim p = U.Starte()
        Oeffne(p, kat, a)
        ' Only tab A is changed and B is opened clean. Closing all therefore asks once, naming
        ' only A by its starred title, and the Yes answer saves A.
        Editor(p).Text = "select 11"
        Oeffne(p, kat, b)
        Assert.Equal({"Wollen Sie die Änderungen (J6 A *) speichern"}, MitDialogen(Sub() Klick(p, "cmnAlleSchliessen_Click")))
        Assert.Equal({"SQL"}, Tabs(p).TabPages.Cast(Of TabPage).Select(Function(t) t.Text))
        Assert.Equal("select 11", Gespeichert(a))

        Oeffne(p, kat, a)
        Editor(p).Text = "select 12"
        ' Answering No discards the edit, so the stored text stays the one saved by close-all.
        Assert.Equal({"Wollen Sie die Änderungen speichern"}, MitDialogen(Sub() Klick(p, "cmnClose_Click"), antwort:=DialogResult.No))
        Assert.Equal("select 11", Gespeichert(a))
        ' The fixed SQL tab at index 0 is not removed by closing it, so the tab list still holds
        ' only SQL.
        Tabs(p).SelectedIndex = 0
        Klick(p, "cmnClose_Click")
        Assert.Equal({"SQL"}, Tabs(p).TabPages.Cast(Of TabPage).Select(Function(t) t.Text))
    End Sub

    <Fact>
    Public Sub J9_Kommentar_setzen_und_entfernen_in_beide_Richtungen()
        Dim p = U.Starte()
        Dim tb = Ctl(Of FastColoredTextBox)(p, "tbsql")
        tb.Text = "select a" & vbCrLf & "from b" & vbCrLf & "where c = 1"
        tb.Selection.Start = New Place(0, 0)
        tb.Selection.End = New Place(2, 1)
        Klick(p, "cmdKommentar_Click")
        Assert.Equal("--select a" & vbCrLf & "--from b" & vbCrLf & "where c = 1", tb.Text)
        tb.Selection.Start = New Place(3, 2)
        tb.Selection.End = New Place(0, 1)
        Klick(p, "cmdKommentarEntfernen_Click")
        Assert.Equal("--select a" & vbCrLf & "from b" & vbCrLf & "where c = 1", tb.Text)
    End Sub

    <Fact>
    Public Sub J13_Schriftart_fuer_alle_Editoren_und_Import_einer_Datei()
        Dim kat = DBLayer.InsertKategorie(U.Ds, "J13")
        Dim sqlId = Statement(kat, "J13 Font", "select 1", True)
        Dim p = U.Starte()
        Oeffne(p, kat, sqlId)
        MitDialogen(Sub() Klick(p, "cmnSchriftart_Click"),
                    Sub(f)
                        ' DialogVon reaches the FontDialog behind the modal form through its owner
                        ' field. The test sets a 14-point font there and closes with OK.
                        DialogVon(Of FontDialog)(f).Font = New Font("DejaVu Sans", 14)
                        f.DialogResult = DialogResult.OK
                    End Sub)
        ' The new font applies to both the SQL tab editor and the editor of the open statement.
        Assert.Equal(14.0F, Ctl(Of FastColoredTextBox)(p, "tbsql").Font.Size)
        Assert.Equal(14.0F, Editor(p).Font.Size)

        Dim datei = IO.Path.Combine(U.Ordner(), "import.sql")
        ' The file uses LF line ends, while the expected editor text has CRLF. The import must
        ' therefore convert each line end.
        IO.File.WriteAllText(datei, "select *" & vbLf & "from ixgroup" & vbLf)
        MitDialogen(Sub() Klick(p, "cmnuImportSQL_Click"),
                    Sub(f)
                        ' The file dialog is answered the same way, with its FileName pointing at
                        ' the file just written.
                        DialogVon(Of OpenFileDialog)(f).FileName = datei
                        f.DialogResult = DialogResult.OK
                    End Sub)
        Assert.Equal("select *" & vbCrLf & "from ixgroup" & vbCrLf, Ctl(Of FastColoredTextBox)(p, "tbsql").Text)
    End Sub
End Class
