' J1 (open the plug-in) and J14 (help).
Imports System.IO
Imports TORTERIO.PlugInLib
Imports Xunit

''' <summary>
''' Shares the one collection environment and database with the other test classes, running one
''' after another.
''' </summary>
<Collection("PlugIn")>
Public Class PlugInTests
    Private ReadOnly U As Umgebung

    ''' <summary>
    ''' Runs before each test, so every test here starts signed in as the admin user.
    ''' </summary>
    Public Sub New(u As Umgebung)
        Me.U = u
        u.Anmelden(1, Umgebung.AdminRechte)
    End Sub

    <Fact>
    Public Sub J1_Admin_sieht_Kopf_Kategorien_und_alle_Statements()
        Dim katId = GarlaRen.DBLayer.InsertKategorie(U.Ds, "J1 Kategorie")
        GarlaRen.DBLayer.InsertSQL(U.Ds, "J1 Statement", katId)
        ' A category without statements must still appear, as a node with no children.
        Dim leer = GarlaRen.DBLayer.InsertKategorie(U.Ds, "J1 Leer")

        Dim p = U.Starte()

        Dim kopf = Ctl(Of Panel)(p, "panTop").Controls.OfType(Of ucHeader).Single()
        Assert.Equal("Daten Export", kopf.Title)
        Dim wurzel = Ctl(Of TreeView)(p, "trv1").Nodes.Cast(Of TreeNode).Single()
        Assert.Equal("SQL-Statements", wurzel.Text)
        Dim kat = wurzel.Nodes(katId.ToString())
        Assert.Equal("J1 Kategorie", kat.Text)
        Assert.Equal({"J1 Statement"}, kat.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        Assert.Equal(0, wurzel.Nodes(leer.ToString()).Nodes.Count)
        ' Admin rights enable the permissions menu item and show the editor tabs.
        Assert.True(Ctl(Of ToolStripMenuItem)(p, "cmnuBerechtigung").Enabled)
        Assert.True(Ctl(Of TabControl)(p, "TabSQL").Visible)
    End Sub

    <Fact>
    Public Sub J14_Hilfe_ruft_die_Hilfe_des_Hosts_mit_der_Adresse_des_PlugIns()
        Dim p = U.Starte()
        Dim kopf = Ctl(Of Panel)(p, "panTop").Controls.OfType(Of ucHeader).Single()
        Dim ausgabe As New StringWriter
        Dim alt = Console.Out
        ' The help call is checked through what it writes to the console. Output is swapped in and
        ' restored in Finally, so a failing click cannot leave Console redirected for later tests.
        Console.SetOut(ausgabe)
        Try
            kopf.Controls.OfType(Of Button).Single().PerformClick()
        Finally
            Console.SetOut(alt)
        End Try
        Assert.Contains("ms-its:hilfesystem.chm::/Brandschutzmanagement.chm::/Brandschutz.htm#BrandUeberschrift", ausgabe.ToString())
    End Sub
End Class
