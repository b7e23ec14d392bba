' J1 (what a user may see and do) and J13 (permissions in FZuweisen).
Imports FastColoredTextBoxNS
Imports GarlaRen
Imports Xunit

''' <summary>
''' Shares the collection environment, so the sign-ins below change the user for later tests until a
''' constructor signs in as admin again.
''' </summary>
<Collection("PlugIn")>
Public Class RechteTests
    Private ReadOnly U As Umgebung

    Public Sub New(u As Umgebung)
        Me.U = u
        u.Anmelden(1, Umgebung.AdminRechte)
    End Sub

    ''' <summary>
    ''' Returns the statement node texts under one category as loaded for the current user, in tree
    ''' order.
    ''' </summary>
    Private Shared Function Statements(p As DatenExportMain, katId As Integer) As String()
        Dim kat = Ctl(Of TreeView)(p, "trv1").Nodes(0).Nodes(katId.ToString())
        Return kat.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text).ToArray()
    End Function

    ''' <summary>
    ''' Single throws unless exactly one row holds wert in spalte. Setting CurrentCell selects that
    ''' row for the following assign or remove click.
    ''' </summary>
    Private Shared Sub Waehle(grid As DataGridView, spalte As String, wert As String)
        grid.CurrentCell = grid.Rows.Cast(Of DataGridViewRow).Single(Function(r) r.Cells(spalte).Value.ToString() = wert).Cells(spalte)
    End Sub

    <Fact>
    Public Sub J13_Zuweisungen_in_FZuweisen_bestimmen_was_der_Benutzer_sieht()
        Dim kat = DBLayer.InsertKategorie(U.Ds, "J13 Rechte")
        Dim a = DBLayer.InsertSQL(U.Ds, "A", kat)
        Dim b = DBLayer.InsertSQL(U.Ds, "B", kat)
        Dim c = DBLayer.InsertSQL(U.Ds, "C", kat)
        Dim d = DBLayer.InsertSQL(U.Ds, "D", kat)
        Dim p = U.Starte()
        MitDialogen(Sub() Klick(p, "cmnuBerechtigung_Click"),
                    Sub(f)
                        Dim trv = Ctl(Of TreeView)(f, "trvSQL")
                        Dim gruppen = Ctl(Of DataGridView)(f, "dgGruppen")
                        ' Statements A and B are each assigned to the same group, one tree
                        ' selection and click at a time.
                        For Each sqlId In {a, b}
                            trv.SelectedNode = trv.Nodes(kat.ToString()).Nodes(sqlId.ToString())
                            Waehle(gruppen, "grpname", "Vertrieb")
                            Ctl(Of Button)(f, "cmdZuweisen").PerformClick()
                        Next
                        ' With chkzuw checked, the grid shows only the groups assigned to the
                        ' selected node, B, selected last. Its single row is removed, so B loses
                        ' the group and A keeps it.
                        Ctl(Of CheckBox)(f, "chkzuw").Checked = True
                        Assert.Equal("Vertrieb", gruppen.Rows.Cast(Of DataGridViewRow).Single().Cells("grpname").Value)
                        Ctl(Of Button)(f, "cmdEntfernen").PerformClick()
                        Assert.Equal(0, gruppen.Rows.Count)

                        trv.SelectedNode = trv.Nodes(kat.ToString()).Nodes(c.ToString())
                        Dim reiter = Ctl(Of TabControl)(f, "TabZuw")
                        reiter.SelectedTab = Ctl(Of TabPage)(f, "tabUser")
                        ' On the user tab with chkzuw cleared, the grid lists users to pick from.
                        ' C and D are each assigned directly to the same user.
                        Ctl(Of CheckBox)(f, "chkzuw").Checked = False
                        Dim benutzer = Ctl(Of DataGridView)(f, "dgUser")
                        Waehle(benutzer, "ident", "meier")
                        Ctl(Of Button)(f, "cmdZuweisen").PerformClick()
                        trv.SelectedNode = trv.Nodes(kat.ToString()).Nodes(d.ToString())
                        Waehle(benutzer, "ident", "meier")
                        Ctl(Of Button)(f, "cmdZuweisen").PerformClick()
                        Ctl(Of Button)(f, "cmdClose").PerformClick()
                    End Sub)

        ' Signing in as user 2 with read rights yields A, C and D, without B, whose assignment was
        ' removed. The permissions menu is disabled for this user.
        U.Anmelden(2, Umgebung.BenutzerRechte)
        p = U.Starte()
        Assert.Equal({"A", "C", "D"}, Statements(p, kat))
        Assert.False(Ctl(Of ToolStripMenuItem)(p, "cmnuBerechtigung").Enabled)
        ' An admin sees every statement whatever the assignments are.
        U.Anmelden(1, Umgebung.AdminRechte)
        Assert.Equal({"A", "B", "C", "D"}, Statements(U.Starte(), kat))
    End Sub

    <Fact>
    Public Sub J1_Ohne_Schreibrecht_sind_Editoren_und_Anlegen_aus()
        ' Both policies have AllowWrite False. The editor tabs are hidden and the add, delete and
        ' permission items are all disabled.
        U.Anmelden(3, {"DatenExport:500:False", "DatenExportSelect:500:False"})
        Dim p = U.Starte()
        Assert.False(Ctl(Of TabControl)(p, "TabSQL").Visible)
        For Each item In {"add_kat", "add_sql", "delKat", "cmnuBerechtigung"}
            Assert.False(Ctl(Of ToolStripMenuItem)(p, item).Enabled)
        Next
    End Sub
End Class
