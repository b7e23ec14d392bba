Imports TORTERIO.XMLStructure
Imports TORTERIO

''' <summary>
''' Assigns stored statements to groups and users of the host (admins only). The statement is
''' chosen in the tree, the groups or users are listed on their tab: every one, or with chkzuw only
''' the assigned ones. A row with autoidzuw holds an assignment.
''' </summary>
Public Class FZuweisen

    ''' <summary>
    ''' Data source handed to every DBLayer call in this form; it is set once in the constructor and
    ''' never replaced.
    ''' </summary>
    Private m_ds As TORTERIODataSource
    ''' <summary>
    ''' Id of the statement picked in the tree. It stays 0 until a level-1 node is selected, and
    ''' LoadZuweisungen does nothing while it is 0.
    ''' </summary>
    Private m_SQLID As Integer

    ''' <summary>
    ''' The tree is filled once here. Both grids stay empty until a statement is chosen.
    ''' </summary>
    Public Sub New(ByVal ds As TORTERIODataSource)
        InitializeComponent()

        m_ds = ds
        Call LoadTree()
    End Sub

    ''' <summary>
    ''' Builds two levels: categories keyed by autoidkat, and under each the statements keyed by
    ''' autoid. On an error the message is shown and the tree keeps whatever nodes were added before
    ''' it.
    ''' </summary>
    Private Sub LoadTree()
        Try
            trvSQL.Nodes.Clear()
            For Each drKat As DataRow In DBLayer.GetAlleKategorien(m_ds).Rows
                ' The key becomes the node's Name. trvSQL_AfterSelect reads the statement id back
                ' from that Name with CInt.
                Dim katNode As TreeNode = trvSQL.Nodes.Add(drKat("autoidkat").ToString, drKat("kategorie").ToString)
                For Each drSQL As DataRow In DBLayer.GetSQLsByKategorie(m_ds, CInt(drKat("autoidkat"))).Rows
                    katNode.Nodes.Add(drSQL("autoid").ToString, drSQL("beschreibung").ToString)
                Next
            Next
        Catch ex As Exception
            LogHandler.ShowError(GetType(FZuweisen), "Fehler beim Laden der SQL-Statements " & vbNewLine & ex.Message, ex)
        End Try
    End Sub

    Private ReadOnly Property AktuellerTab As Enum_GroOrUserTab
        Get
            ' Any tab other than tabUser counts as the groups tab.
            Return If(TabZuw.SelectedTab Is tabUser, Enum_GroOrUserTab.User, Enum_GroOrUserTab.Grp)
        End Get
    End Property

    Private ReadOnly Property AktuellesGrid As DataGridView
        Get
            Return If(AktuellerTab = Enum_GroOrUserTab.User, dgUser, dgGruppen)
        End Get
    End Property

    Private Sub LoadZuweisungen()
        Try
            If m_SQLID = 0 Then Exit Sub
            ' Only the grid of the visible tab is reloaded. The other grid keeps its old rows
            ' until its tab is shown, because the tab change also calls this method through
            ' AnzeigeGeaendert.
            If AktuellerTab = Enum_GroOrUserTab.Grp Then
                dgGruppen.DataSource = DBLayer.GetGruppenZuw(m_ds, m_SQLID, chkzuw.Checked)
            Else
                dgUser.DataSource = DBLayer.GetUserZuw(m_ds, m_SQLID, chkzuw.Checked)
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(FZuweisen), "Fehler beim Laden der Zuweisungen " & vbNewLine & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>The row of the grid's current cell, or Nothing.</summary>
    Private Function AktuelleZeile() As DataRow
        If AktuellesGrid.CurrentRow Is Nothing Then Return Nothing
        ' The cast expects each bound item to be a DataRowView, which is what a grid bound to a
        ' DataTable or DataView yields.
        Return DirectCast(AktuellesGrid.CurrentRow.DataBoundItem, DataRowView).Row
    End Function

    Private Sub trvSQL_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles trvSQL.AfterSelect
        ' Only statements (level 1 here) can be assigned.
        If e.Node.Level = 1 Then
            m_SQLID = CInt(e.Node.Name)
            lbSQL.Text = e.Node.Text
            Call LoadZuweisungen()
        End If
    End Sub

    ''' <summary>
    ''' The same reload serves both the filter checkbox and the tab switch. Before any statement is
    ''' chosen it returns at once because m_SQLID is still 0.
    ''' </summary>
    Private Sub AnzeigeGeaendert(sender As Object, e As EventArgs) Handles chkzuw.CheckedChanged, TabZuw.SelectedIndexChanged
        Call LoadZuweisungen()
    End Sub

    Private Sub cmdZuweisen_Click(sender As Object, e As EventArgs) Handles cmdZuweisen.Click
        Dim dr As DataRow = AktuelleZeile()
        ' Only a row whose autoidzuw is DBNull, that is one not yet assigned, is assigned. For
        ' example, clicking again on a row that already shows autoidzuw 17 does nothing, so no
        ' duplicate assignment is written.
        If dr Is Nothing OrElse Not IsDBNull(dr("autoidzuw")) Then Exit Sub
        If AktuellerTab = Enum_GroOrUserTab.Grp Then
            DBLayer.UpdateZuweisungGrp(m_ds, dr, m_SQLID)
        Else
            DBLayer.UpdateZuweisungUser(m_ds, dr, m_SQLID)
        End If
        ' The reload makes the row show its new autoidzuw, so a second click on it is skipped by
        ' the check above.
        Call LoadZuweisungen()
    End Sub

    Private Sub cmdEntfernen_Click(sender As Object, e As EventArgs) Handles cmdEntfernen.Click
        Dim dr As DataRow = AktuelleZeile()
        ' Removing needs an existing assignment. One delete call serves both tabs because it goes
        ' only by the assignment's own id.
        If dr Is Nothing OrElse IsDBNull(dr("autoidzuw")) Then Exit Sub
        DBLayer.DelZuweisungUserGrp(m_ds, CInt(dr("autoidzuw")))
        ' With chkzuw checked, the removed row drops out of the list after this reload.
        Call LoadZuweisungen()
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Close()
    End Sub
End Class
