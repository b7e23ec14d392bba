' Keeps SQL statements in named categories, edits them in syntax-coloured tabs, runs them against
' the project data source, and exports or copies the results. The constructor fetches three
' security policies, the data source and the user id. Load then reads the user and group
' assignments and builds the statement tree, filtered by them. Each opened statement gets a tab
' whose Tag is the statement key, and its editor is stored under that key in m_DicOfSqlTextboxes,
' while m_SelTabPage tracks the active tab. Running either binds a SELECT result to the grid or
' sends GO-separated batches one after another asynchronously. The exports reuse the last text
' that was run.
Imports TORTERIO
Imports TORTERIO.XMLStructure
Imports TORTERIO.PlugInLib
Imports FCTB = FastColoredTextBoxNS
Imports System.Drawing.Printing
Imports TORTERIO.BLL.DRARALIO
Imports System.Text.RegularExpressions


''' <summary>
''' The name in SecurityInfo is the same text as ProvidedName, which is the policy the constructor
''' reads for the GUI rights. The two further policy names below are read the same way but are not
''' listed in the attribute.
''' </summary>
<PlugInInfo("DatenExport", True, "DatenExport", False, "", True), SecurityInfo({"DatenExport"})> Public Class DatenExportMain
    Inherits AbstractPlugInUC

#Region "Defaults"
    'Security Policy members
    'Rechte für die GUI
    Private m_SecPolicy As DRARALIOSecurityPolicy
    'Rechte zum ausführen von SELECT-Statements
    Private m_SecPolicySelect As DRARALIOSecurityPolicy
    'Rechte zum Ausführen von AUSFÜHR-Statements
    Private m_SecPolicyExecute As DRARALIOSecurityPolicy

    ''' <summary>
    ''' Every query of this control runs through this one data source, which is taken once in the
    ''' constructor.
    ''' </summary>
    Dim m_ds As TORTERIODataSource
    Dim m_ReportWindows As New Dictionary(Of Guid, TORTERIO.BLL.DRARALIO.FReports)

    'Letzte ausgwählte BRS-ID (nur in Bezug auf die TreeView1)
    Dim m_LastSelected_BRSId As Integer = -1

    'erste sichtbare Zeile im DG
    Dim m_FirstVisibleRowIndex As Integer = -1

    'Constants
    Public Const ProvidedName As String = "DatenExport"
    ''' <summary>
    ''' Name of the policy for running SELECT statements. A GroupLevel below 1000 grants the right
    ''' in tbSqlUeberpruefung and LoadDGDaten.
    ''' </summary>
    Public Const ProvidedNameSelect As String = "DatenExportSelect"
    ''' <summary>
    ''' Name of the policy for running non-SELECT statements, checked with the same below-1000 rule.
    ''' </summary>
    Public Const ProvidedNameExecute As String = "DatenExportExecuteSQL"


    ''' <summary>
    ''' Node that was under the mouse at the last click on trv1, which that click puts into label
    ''' editing.
    ''' </summary>
    Dim m_node As TreeNode

    ''' <summary>
    ''' Kind of the statement about to run. tbSqlUeberpruefung sets it from the radio buttons, and
    ''' LoadDGDaten reads it right after that check. If neither radio button is checked, it keeps
    ''' its previous value.
    ''' </summary>
    Private m_sqlArt As enum_SQLArt

    ''' <summary>
    ''' Keys of the assignment rows that name the current user directly, refilled by GetUserids.
    ''' </summary>
    Dim m_ListOfUserIds As New List(Of String)
    ''' <summary>
    ''' Ids of the user's groups, kept both as a list and as a comma-separated text. The text goes
    ''' straight into an IN clause in LoadBerechtigung.
    ''' </summary>
    Dim m_ListOfGroupIds As New List(Of String)
    Dim m_GroupIDs As String = ""


    ''' <summary>
    ''' Keys of the statements this user may see, filled by LoadBerechtigung. LoadTree tests each
    ''' statement's autoid against it after conversion to String.
    ''' </summary>
    Dim m_ListOfErlSQLIDs As New List(Of String)
    Dim m_ListOfGroupsZuw As New List(Of String)

    ''' <summary>
    ''' Id of the current user, concatenated into the assignment queries.
    ''' </summary>
    Dim m_UID As Integer
    'Wird als Übergabewert verwendet um in tvbRegelung den richtigen Knoten zu finden
    Dim m_Katname As String
    'wird zum Auffinden des Cursors benötigt
    Dim m_tbsqlZeile As Integer
    ''' <summary>
    ''' Character offset in the editor at which tbsql_DragDrop inserts a dropped name. tbsql_Leave
    ''' sets it.
    ''' </summary>
    Dim m_tbsqlCursorPos As Integer

    ''' <summary>
    ''' Maps a statement key to its editor, with 0 for the default editor tbsql. A tab's Tag holds
    ''' the same key, so m_DicOfSqlTextboxes.Item(m_SelTabPage.Tag) finds the active editor. Opening
    ''' a statement adds the pair, and closing a tab removes both, which keeps the dictionary and
    ''' TabSQL in step.
    ''' </summary>
    Dim m_DicOfSqlTextboxes As New Dictionary(Of Integer, FCTB.FastColoredTextBox)
    ''' <summary>
    ''' Text that was last handed to LoadDGDaten, either the selection or the whole editor. It is
    ''' set before the permission check, and all export buttons run it again.
    ''' </summary>
    Dim m_SelectStatement As String = ""

    'Member für Tab und Fastcolorbox
    Dim m_SelTabPage As TabPage
    ''' <summary>
    ''' Editor of the active tab. AktuelleFastColorTextboxSetzen refreshes it before a drop or a
    ''' generated query writes into it.
    ''' </summary>
    Dim m_SelectedFSCBox As FCTB.FastColoredTextBox

#End Region

    ''' <summary>
    ''' Reads all three policies, the data source and the user before the control loads, because
    ''' Load and every handler depend on them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        m_SecPolicy = DRARALIOSecurityProvider.GetInheritedSecPolicy(ProvidedName)
        m_SecPolicySelect = DRARALIOSecurityProvider.GetInheritedSecPolicy(ProvidedNameSelect)
        m_SecPolicyExecute = DRARALIOSecurityProvider.GetInheritedSecPolicy(ProvidedNameExecute)
        ' The data source is chosen by the name in the application settings from the project that
        ' is active when the control is created.
        m_ds = XMLStructure.XMLProject.ActiveProject.GetDataSource(My.Settings.DataSource)
        ' Id of the logged-in user, used by GetUserids and LoadBerechtigung to find that user's
        ' assignments.
        m_UID = DRARALIOSecurityProvider.CurrentUser.ID


    End Sub

#Region "Load und vordefinierte Rechtevergabe"
    ''' <summary>
    ''' The order of the calls matters. GetUserids builds m_GroupIDs, LoadBerechtigung needs
    ''' m_GroupIDs to fill m_ListOfErlSQLIDs, and LoadTree filters the statements by that list. An
    ''' exception in any step skips the remaining steps.
    ''' </summary>
    Private Sub FLMain_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try
            'Bilder füge in Treeview ein
            ImageListTrv.Images.Add(My.Resources.db)
            ' The order of the images fixes the indices that the trees use: 0 for the root, 1 for
            ' categories, 2 for statements, 3 for tables, 4 for columns and 5 for views.
            ImageListTrv.Images.Add(My.Resources.folder)
            ImageListTrv.Images.Add(My.Resources.SQL2)
            ImageListTrv.Images.Add(My.Resources.Tabellen)
            ImageListTrv.Images.Add(My.Resources.spalten)
            ImageListTrv.Images.Add(My.Resources.View)

            'Initiales Setzen des Standart Tabs auf TabPage3 (SQL-Ausführen)
            m_DicOfSqlTextboxes.Add(0, tbsql)

            ' Has to run before LoadBerechtigung, whose query is built from the group list filled
            ' here.
            Call GetUserids()
            'Label erstmal leer machen
            lbErgebnis.Text = ""
            'Header laden
            Call LoadHeader()
            'Berechtigungen von Benutzer und mapping laden
            Call LoadBerechtigung()
            'Baum laden
            Call LoadTree()
            ' Saving starts disabled. ChangedSetzen and tbSql_TextChanged switch it on once an
            ' editor changes.
            cmdSave.Enabled = False
            'tooltips laden
            Call LoadTooltips()

            'Settings setzen
            m_SelTabPage = TabPage3
        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler beim Laden" & ex.Message, ex)
        End Try
    End Sub

    'Header laden
    Private Sub LoadHeader()
        ' The header control fills the top panel, and its help event is routed to cmdHelp_Click.
        Dim hd As New ucHeader
        panTop.Controls.Add(hd)
        hd.Title = "Daten Export"
        hd.ShowReports = False
        AddHandler hd.HelpClicked, AddressOf cmdHelp_Click
        hd.Dock = DockStyle.Fill
    End Sub

    'Userids auslesen
    Private Sub GetUserids()
        Try
            'Userids herausfinden, welche für dienen Benutzer berechtigt sind
            m_ListOfUserIds.Clear()
            ' The user id is concatenated into the query. Each matching assignment row adds its
            ' key to m_ListOfUserIds.
            Dim sQuery As String = "select autoid as zuwautoid from t_daten_export_zuw where userid=" & m_UID
            Dim daUser As DataTable = m_ds.RunQuery(sQuery)
            For Each drUser As DataRow In daUser.Rows
                m_ListOfUserIds.Add(drUser.Item("zuwautoid"))
            Next

            'Gruppenberechtigung mitberücksichtigen
            sQuery = "select distinct  id2 from ixxtab where  id1=" & m_UID
            ' Reads the groups of the user as id2 values of the rows whose id1 is the user.
            ' DISTINCT keeps each group once in the list.
            Dim daGrp As DataTable = m_ds.RunQuery(sQuery)
            For Each drGrp As DataRow In daGrp.Rows
                m_ListOfGroupIds.Add(drGrp.Item("id2"))

                ' Builds the list for the IN clause. For example, groups 3 and 7 give "3,7,", and
                ' the TrimEnd below turns this into "3,7".
                m_GroupIDs &= drGrp.Item("id2") & ","
            Next
            'Letztes , entfernen
            m_GroupIDs = m_GroupIDs.TrimEnd(",")
        Catch ex As Exception
            LogHandler.ShowError(GetType(FZuweisen), "Fehler beim Auslesen " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Collects the statement keys granted to the user directly or through a group. It then sets
    ''' which menu entries and editors are available for the policies.
    ''' </summary>
    Private Sub LoadBerechtigung()
        Try
            Dim sQuery As String = ""
            sQuery = "select sqlid from t_daten_export_zuw" & vbNewLine
            ' With no groups, the clause is only the user test, which keeps an empty IN () out of
            ' the query. For example, groups "3,7" and user 12 give "where grpid in (3,7) or
            ' userid=12".
            If m_GroupIDs <> String.Empty Then
                sQuery &= " where grpid in (" & m_GroupIDs & ")" & vbNewLine
                sQuery &= " or userid=" & m_UID
            Else
                sQuery &= " where userid=" & m_UID
            End If

            Dim daData As DataTable = m_ds.RunQuery(sQuery)
            m_ListOfErlSQLIDs.Clear()
            For Each drData As DataRow In daData.Rows
                ' Duplicates can occur when both a group and the user are granted the same
                ' statement. They only repeat entries that Contains finds anyway.
                m_ListOfErlSQLIDs.Add(drData("sqlid"))
            Next

            'sqlid und grpid bzw. userid abgleichen
            'wenn berechtigung dann wird im nodemousclick untersucht, ob im Dictionary die Sqlid relevant ist
            'Wenn SqlID nicht im Dictionary vorhanden ist dann wird Hinzugefügt, da aktuelles Statement geöffnet werden soll


            'Benutzer ist Admin
            If m_SecPolicy.GroupLevel <= 100 Then
                ' In this control, a GroupLevel of 100 or lower counts as admin. The same test
                ' lets LoadTree show every statement and LoadDGDaten run anything.
                cmnuBerechtigung.Enabled = True
            Else
                'Bearbeitung für Nicht-Admins verbieten
                cmnuBerechtigung.Enabled = False
            End If
            ' Without write rights on the SELECT policy, the editor tabs are hidden and the
            ' category and statement menu entries are switched off here.
            If Not m_SecPolicySelect.AllowWrite Then
                'SQL-Fastcolor Textboxes ausblenden
                TabSQL.Visible = False
                delKat.Enabled = False
                add_kat.Enabled = False
                add_sql.Enabled = False
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(FZuweisen), "Fehler bei den Berechtigungen " & ex.Message, ex)
        End Try
    End Sub

    Private Sub LoadTooltips()
        Try
            'tooltips laden
            ToolTip1.SetToolTip(cmdKommentar, "Kommentiert die ausgewählten Textzeilen aus")
            ToolTip1.SetToolTip(cmdKommentarEntfernen, "Hebt die Auskommentierung der ausgewählten Textzeilen auf")
            ToolTip1.SetToolTip(table2Clipboard, "Daten in die Zwischenablage speichern")
            ToolTip1.SetToolTip(cmdAusfuehren, "Ausführen")
            ToolTip1.SetToolTip(cmdSave, "Alle Änderungen Speichern")
        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler bei den Tooltips " & ex.Message, ex)
        End Try
    End Sub

#End Region

#Region "Dgs laden/Aktualisieren"

    Private Sub LoadDGStruktur()

    End Sub

    ''' <summary>
    ''' Runs the active editor's text, or its selection if there is one, after tbSqlUeberpruefung
    ''' has passed. A SELECT fills dgStamm. Any other kind is split at GO lines and sent batch by
    ''' batch through ExecuteNonQuery, and the row counts arrive later in lbErgebnis. Any exception
    ''' clears the grid and shows the message in red.
    ''' </summary>
    Private Sub LoadDGDaten()
        Try
            ' The active tab's Tag is the dictionary key, so this reads the editor that belongs to
            ' the selected tab.
            Dim tmpText As String = m_DicOfSqlTextboxes.Item(m_SelTabPage.Tag).Text


            'Wenn User einen bestimmten Codeteil markiert hat dann diesen testen, ansonsten alles testen
            If m_DicOfSqlTextboxes.Item(m_SelTabPage.Tag).SelectedText <> String.Empty Then
                tmpText = m_DicOfSqlTextboxes.Item(m_SelTabPage.Tag).SelectedText
            End If
            Dim AusfuehrungErlaubt As Boolean = False

            ' Stored before the check so the export buttons always work on the text last
            ' attempted.
            m_SelectStatement = tmpText

            'Testet ob Sql ausführbar ist
            If tbSqlUeberpruefung(tmpText) Then

                ' Once tbSqlUeberpruefung has passed, these branches set the flag for either kind.
                ' A Select that got this far has a select level below 1000, and any non-Select
                ' meets the ElseIf.
                If m_sqlArt = enum_SQLArt.Select AndAlso m_SecPolicySelect.GroupLevel < 1000 Then
                    AusfuehrungErlaubt = True
                ElseIf m_sqlArt <> enum_SQLArt.Select OrElse m_SecPolicyExecute.GroupLevel < 1000 Then
                    AusfuehrungErlaubt = True
                End If


                'Benutzer ist Admin
                If m_SecPolicy.GroupLevel <= 100 Then
                    AusfuehrungErlaubt = True
                End If

                'Wenn Berechtigung vorhanden dan Statement ausführen
                If AusfuehrungErlaubt Then
                    If m_sqlArt = enum_SQLArt.Select Then

                        'Meldung
                        MeldungAusgabeText("Beginne Ausführung..." & vbNewLine, Color.Black)
                        'Refresh, um die Beschriftung der Ausführung anzuzeigen
                        Me.Refresh()
                        ' The query runs synchronously on the UI thread. The Refresh just before
                        ' it makes the "Beginne Ausführung" text visible while the query is
                        ' running.
                        Dim dtData As DataTable = m_ds.RunQuery(tmpText)

                        'entferne Bytearrays, da diese zu Fehlermeldungen führen
                        Dim ColumnsToRemove As New ArrayList()
                        ' Columns are collected first and removed in a second loop, because
                        ' removing from dtData.Columns while enumerating it would break the For
                        ' Each.
                        For Each c As DataColumn In dtData.Columns
                            If c.DataType.FullName = "System.Byte[]" Then
                                ColumnsToRemove.Add(c)
                            End If
                        Next

                        For Each col As DataColumn In ColumnsToRemove
                            dtData.Columns.Remove(col)
                        Next

                        dgStamm.DataSource = dtData

                        'Meldung
                        MeldungAusgabeText(dtData.Rows.Count & " Ergebnisse", Color.Black)

                    Else

                        'dgData ausschalten
                        dgStamm.DataSource = Nothing

                        ' Each piece is trimmed before it is compared, so line-break characters or
                        ' blanks left around a GO line do not stop it from matching.
                        Dim lzteilen() As String = tmpText.Split(vbCrLf)
                        Dim sNeuquery As String = ""
                        'Meldung
                        MeldungAusgabeText("Beginne Ausführung..." & vbNewLine, Color.Black)
                        'Refresh, um die Beschriftung der Ausführung anzuzeigen
                        Me.Refresh()

                        ' One command object serves every batch. ExecuteNonQuery waits for the
                        ' previous batch to end before it reuses the command, and it sets the
                        ' timeout to 0 before each send.
                        Using lcmd As SqlClient.SqlCommand = m_ds.Connection.CreateCommand

                            lcmd.CommandTimeout = 600
                            'Die einzelnen Execustes ausführen
                            For Each lz In lzteilen

                                'Enstspricht einem Go Statement
                                If lz.Trim.ToUpper = "GO" Then
                                    ' A line that is only GO closes the collected batch. For
                                    ' "create table a(x int)", GO, "insert a values(1)", the
                                    ' create runs here and the insert runs after the loop.
                                    lcmd.CommandText = sNeuquery
                                    'Query ausführen
                                    Call ExecuteNonQuery(lcmd)
                                    sNeuquery = ""
                                Else
                                    sNeuquery &= lz & vbCrLf
                                End If
                            Next
                            ' The text after the last GO runs as the final batch. When the text
                            ' ends with a GO line, this remainder is empty but is still sent.
                            lcmd.CommandText = sNeuquery
                            'Query ausführen
                            Call ExecuteNonQuery(lcmd)

                        End Using
                    End If
                Else
                    ' Reached only when no branch above granted the run. The grid is cleared so no
                    ' old result stays visible beside the red message.
                    dgStamm.DataSource = Nothing
                    'Meldung
                    MeldungAusgabeText("Keine Berechtigung zum Ausführen des SQL-Statements", Color.Red)
                End If

            End If


        Catch ex As Exception
            dgStamm.DataSource = Nothing
            'Meldung
            MeldungAusgabeText("Fehler " & ex.Message, Color.Red)
        End Try
    End Sub

    'Zahl der Batches, deren Callback noch aussteht
    Private m_OffeneBatches As Integer

    'Führt das executesstatement asynchron aus
    Private Sub ExecuteNonQuery(tcmd As SqlClient.SqlCommand)
        ' Starts one batch asynchronously. It first blocks in a message loop until no batch is
        ' outstanding, so the batches keep their order and never overlap on the shared connection.
        Try
            'Startet die ExecutesQuery (asynchrone Ausführung)
            'Zeit unendlich machen
            tcmd.CommandTimeout = 0
            ' SqlClient runs one command at a time on the connection, so the batch before must
            ' have ended in ExecuteNonQueryCallback first; the batches run in their order.
            Do While m_OffeneBatches > 0
                ' DoEvents keeps the UI thread pumping messages. The callback's Invoke to
                ' DisplayResult needs that thread. Without DoEvents, the callback could not
                ' finish, m_OffeneBatches would never drop, and this loop would never end.
                Application.DoEvents()
            Loop
            'Sobald das Statement ausgeführt wurde, wird ein Callback in ausgeführt
            tcmd.BeginExecuteNonQuery(AddressOf ExecuteNonQueryCallback, tcmd)
            ' The count rises after the start and falls in the callback's Finally. A value above
            ' zero means a batch is still open.
            Threading.Interlocked.Increment(m_OffeneBatches)
        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler " & ex.Message, ex)
        End Try
    End Sub

    'Asynchroner callback
    Private Sub ExecuteNonQueryCallback(Result As IAsyncResult)
        Try
            'cmd ist das ausgeführte Cmd
            Dim value As Integer
            Dim cmd As SqlClient.SqlCommand = CType(Result.AsyncState, SqlClient.SqlCommand)

            'Fragt ab, ob die Query ausgeführt ist
            value = cmd.EndExecuteNonQuery(Result)
            'Ausgabe liegt in einem anderen Thread, deshalb hier ein delegate nötig  
            Invoke(New Action(Of String)(AddressOf DisplayResult), value.ToString & " Zeile(n) betroffen")

        Catch ex As Exception
            'Ausgabe liegt in einem anderen Thread, deshalb hier ein delegate nötig
            Invoke(New Action(Of String)(AddressOf DisplayResult), ex.Message.ToString)
            LogHandler.ShowError(GetType(DatenExportMain), " " & ex.Message, ex)
        Finally
            ' Placed in Finally so that a failed batch also frees the slot and the next batch in
            ' ExecuteNonQuery can start.
            Threading.Interlocked.Decrement(m_OffeneBatches)
        End Try
    End Sub

    'Schreiben eines Ergebnis Textes ind ei Mitteilung
    Private Sub DisplayResult(Text As String)
        ' Only the label is updated, not tbMeldungen. The text of the last batch to finish is the
        ' one that stays visible.
        lbErgebnis.Text = Text
    End Sub

#End Region

#Region "Treeview Zeug"

    ''' <summary>
    ''' Rebuilds the statement tree from the database. Under the root are all categories, keyed by
    ''' autoidkat in Name. Each statement node is keyed by autoid and carries its DataRow as Tag,
    ''' which trv1_AfterSelect opens. Admins see every statement. Others see only the keys in
    ''' m_ListOfErlSQLIDs, while all categories are shown, including those left empty for the user.
    ''' </summary>
    Private Sub LoadTree()
        Try

            trv1.Nodes.Clear()

            ' Root node with key and text "SQL-Statements" and image 0. The later code reaches it
            ' as Nodes(0).
            trv1.Nodes.Add("SQL-Statements", "SQL-Statements", 0, 0)

            'Je nach benutzer rechte holen(Autoid, Kategoriebez) hinzu, dann die einzelnen Sqs holen

            Dim dtKats As DataTable = DBLayer.GetAlleKategorien(m_ds)

            'SQLs dürfen nur gezeigt werden, wenn Statement hinzugefügt wird
            For Each drKat As DataRow In dtKats.Rows
                ' The category's database key becomes the node Name. add_sql, delKat, the
                ' drag-drop update and the rename all read it back from there with CInt.
                Dim tmpnode As TreeNode = trv1.Nodes(0).Nodes.Add(drKat("autoidkat"), drKat("kategorie"), 1, 1)
                ' One query per category, so the number of round trips grows with the number of
                ' categories.
                Dim dtSql As DataTable = DBLayer.GetSQLsByKategorie(m_ds, CInt(drKat("autoidkat")))
                For Each drSQL As DataRow In dtSql.Rows

                    'Berechtigung vorhanden
                    If m_SecPolicy.GroupLevel <= 100 Then
                        'Admin: Alles zulassen
                        tmpnode.Nodes.Add(drSQL("autoid").ToString, drSQL("beschreibung").ToString, 2, 2).Tag = drSQL
                    Else
                        'Berechtigung vorhanden
                        If m_ListOfErlSQLIDs.Contains(drSQL("autoid")) Then
                            ' The Tag DataRow is the only link from a node to its stored text,
                            ' description and category.
                            tmpnode.Nodes.Add(drSQL("autoid").ToString, drSQL("beschreibung").ToString, 2, 2).Tag = drSQL
                        End If
                    End If
                Next
            Next

        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler beim Laden des Baum" & ex.Message, ex)
        End Try
    End Sub


    'Treeview Knoten selektiert
    Private Sub trv1_AfterSelect(sender As System.Object, e As TreeViewEventArgs) Handles trv1.AfterSelect
        Try
            'Sofort neuanlegen
            'Nicht alles neu anlegen
            Dim bTabgefunden As Boolean = False
            ' Root and category nodes carry no Tag, and DirectCast of Nothing yields Nothing, so
            ' the test below filters them out.
            Dim drSQL As DataRow = DirectCast(e.Node.Tag, DataRow)

            If trv1.SelectedNode.Level > 0 AndAlso drSQL IsNot Nothing Then

                'Suchen nach vorhandenem Tabpage
                For Each tp As TabPage In TabSQL.TabPages
                    ' The tab Tag and autoid are compared loosely, so a numeric key and its text
                    ' form still match.
                    If tp.Tag = drSQL.Item("autoid") Then
                        bTabgefunden = True
                        TabSQL.SelectedTab = tp
                        m_SelTabPage = tp
                        Exit For
                    End If
                Next

                'Nicht gefunden dann ein neues Tab Anlegen
                If bTabgefunden = False Then


                    ' A new tab is titled with the description and tagged with autoid, which the
                    ' dictionary and the later lookups use as the key.
                    Dim newTabpage As New TabPage
                    newTabpage.Text = drSQL.Item("beschreibung").ToString
                    newTabpage.Tag = drSQL.Item("autoid")

                    'Neue Fastcol-Textbox überlegen
                    Dim newFastColTextbox As New FCTB.FastColoredTextBox

                    newFastColTextbox.Dock = DockStyle.Fill

                    newFastColTextbox.Language = FCTB.Language.SQL
                    newFastColTextbox.BorderStyle = BorderStyle.FixedSingle
                    newFastColTextbox.RightBracket = ")"c
                    newFastColTextbox.AllowDrop = True

                    ' The stored text is set before the TextChanged handler is attached, so
                    ' loading a statement does not mark its tab as changed.
                    newFastColTextbox.Text = drSQL.Item("sqlstatement").ToString
                    ' The editor carries the same DataRow as the node. Speichern and SaveFSCBox
                    ' take the category, description and key for the save from it.
                    newFastColTextbox.Tag = drSQL
                    'Events hinzufügen
                    AddHandler newFastColTextbox.TextChanged, AddressOf ChangedSetzen
                    AddHandler newFastColTextbox.DragDrop, AddressOf tbsql_DragDrop
                    AddHandler newFastColTextbox.DragEnter, AddressOf tbsql_DragEnter
                    AddHandler newFastColTextbox.Leave, AddressOf tbsql_Leave

                    'Sql_dic neuen Eintrag hinzufügen

                    m_DicOfSqlTextboxes.Add(drSQL.Item("autoid"), newFastColTextbox)

                    'Textbox dem Tab hinzufügen
                    newTabpage.Controls.Add(newFastColTextbox)
                    ' The tab is added, selected and recorded in m_SelTabPage, so running and
                    ' saving act on it right away.
                    TabSQL.TabPages.Add(newTabpage)
                    TabSQL.SelectedTab = newTabpage
                    m_SelTabPage = newTabpage
                End If
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler beim Bearbeiten des Baumes" & ex.Message, ex)
        End Try
    End Sub

    'Wird eine Änderung in der Textbox vorgenommen, wird ein * an den Namen des Tabs hinzugefügt
    Private Sub ChangedSetzen(sender As Object, e As EventArgs)
        ' Marks the selected tab, not the sender's tab. The marker " *" is added once, and
        ' Speichern trims it off again, so "Umsatz" becomes "Umsatz *" and then "Umsatz" after a
        ' save.
        If Not TabSQL.SelectedTab.Text.EndsWith("*") Then
            TabSQL.SelectedTab.Text &= " *"
            cmdSave.Enabled = True
        End If
    End Sub
    Private Sub cmdAusfuehren_Click(sender As System.Object, e As System.EventArgs) Handles cmdAusfuehren.Click
        Call LoadDGDaten()
    End Sub

    ''' <summary>
    ''' Asks once and then saves every tab that carries the change marker.
    ''' </summary>
    Private Sub cmdSave_Click(sender As System.Object, e As System.EventArgs) Handles cmdSave.Click
        Try
            Dim msg As MsgBoxResult = MsgBox("Wollen Sie alle Änderungen in den SQL-Statements speichern?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
            If msg = MsgBoxResult.Yes Then
                Call Speichern()
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler beim Speichern " & ex.Message, ex)
        End Try
    End Sub

    Private Sub cmdZuweisen_Click(sender As System.Object, e As System.EventArgs)

    End Sub

    ''' <summary>
    ''' Rebuilds the whole text and puts "--" in front of each line from the selection's first line
    ''' to its last line, in either drag direction. The line indices are zero-based, like
    ''' loopcounter. Then the caret goes back to its old character offset.
    ''' </summary>
    Private Sub cmdKommentar_Click(sender As System.Object, e As System.EventArgs) Handles cmdKommentar.Click
        Try
            Dim aktuelleTextbox As FCTB.FastColoredTextBox = m_DicOfSqlTextboxes.Item(m_SelTabPage.Tag)
            Dim Startpos As Integer = aktuelleTextbox.SelectionStart
            Dim LineEnd As Integer = aktuelleTextbox.Selection.End.iLine
            Dim linestart As Integer = aktuelleTextbox.Selection.Start.iLine
            Dim loopcounter = 0
            Dim ausgabeTextbox As String = ""
            For Each zeile In aktuelleTextbox.Lines

                'End ist größer Start, d.h. Start bzw. der Cursor, wird nach oben gezogen und imemr ende nach unten
                If LineEnd < linestart Then
                    'Es dürfen nur die ausgewählten Zeilen kommentiert werden, je nach Richtung des Aufziehens
                    If loopcounter >= LineEnd AndAlso loopcounter <= linestart Then
                        ausgabeTextbox = ausgabeTextbox & "--" & zeile & vbCrLf
                    Else
                        ausgabeTextbox = ausgabeTextbox & zeile & vbCrLf
                    End If
                Else
                    'Cursor wird vom oberen Start zum unteren Ende gezogen, d.h. Startlinie ist kleiner als Ende
                    If loopcounter >= linestart AndAlso loopcounter <= LineEnd Then
                        ausgabeTextbox = ausgabeTextbox & "--" & zeile & vbCrLf
                    Else
                        ausgabeTextbox = ausgabeTextbox & zeile & vbCrLf
                    End If
                End If
                loopcounter += 1
            Next

            ' Each rebuilt line ends with vbCrLf, and only trailing line-feed characters are
            ' trimmed before the text is written back.
            aktuelleTextbox.Text = ausgabeTextbox.TrimEnd(vbLf)
            aktuelleTextbox.SelectionStart = Startpos
        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler beim Kommentar setzen " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the leading dashes of the selected lines that start with "--". Empty lines are
    ''' skipped before any character is read. A single-line selection falls into the second branch,
    ''' because its start and end are equal there.
    ''' </summary>
    Private Sub cmdKommentarEntfernen_Click(sender As System.Object, e As System.EventArgs) Handles cmdKommentarEntfernen.Click
        Try
            Dim aktuelleTextbox As FCTB.FastColoredTextBox = m_DicOfSqlTextboxes.Item(m_SelTabPage.Tag)
            Dim Startpos As Integer = aktuelleTextbox.SelectionStart
            Dim LineStart As Integer = aktuelleTextbox.Selection.Start.iLine
            Dim LineEnd As Integer = aktuelleTextbox.Selection.End.iLine
            Dim loopcounter = 0
            Dim ausgabeTextbox As String = ""
            For Each zeile In aktuelleTextbox.Lines

                'End ist größer Start, d.h. Start bzw. der Cursor, wird nach oben gezogen und imemr ende nach unten
                If LineStart < LineEnd Then
                    'Es dürfen nur die ausgewählten Zeilen kommentiert werden, je nach Richtung des Aufziehens
                    If zeile <> String.Empty Then
                        If loopcounter >= LineStart AndAlso loopcounter <= LineEnd Then
                            'Wenn das erste Zeichen ein Kommentar ist, dann nehme den Kommentarter
                            'Wenn nicht dann normal hinzufügen
                            If zeile(0) = "-" AndAlso zeile(1) = "-" Then
                                ' TrimStart removes every leading dash, so "---x" becomes "x". A
                                ' line with blanks in front of "--" is not uncommented, because
                                ' only positions 0 and 1 are checked.
                                ausgabeTextbox = ausgabeTextbox & zeile.ToString.TrimStart("-"c) & vbCrLf
                            Else
                                ausgabeTextbox = ausgabeTextbox & zeile & vbCrLf
                            End If
                        Else
                            ausgabeTextbox = ausgabeTextbox & zeile & vbCrLf
                        End If
                    Else
                        ausgabeTextbox = ausgabeTextbox & zeile & vbCrLf
                    End If
                Else
                    If zeile <> String.Empty Then
                        'Cursor wird vom oberen Start zum unteren Ende gezogen, d.h. Startlinie ist kleiner als Ende
                        If loopcounter >= LineEnd AndAlso loopcounter <= LineStart Then
                            'Wenn das erste Zeichen ein Kommentar ist, dann nehme den Kommentarter
                            'Wenn nicht dann normal hinzufügen
                            If zeile(0) = "-" AndAlso zeile(1) = "-" Then
                                ausgabeTextbox = ausgabeTextbox & zeile.ToString.TrimStart("-"c) & vbCrLf
                            Else
                                ausgabeTextbox = ausgabeTextbox & zeile & vbCrLf
                            End If
                        Else
                            ausgabeTextbox = ausgabeTextbox & zeile & vbCrLf
                        End If
                    Else
                        ausgabeTextbox = ausgabeTextbox & zeile & vbCrLf
                    End If
                End If
                loopcounter += 1
            Next

            aktuelleTextbox.Text = ausgabeTextbox.TrimEnd(vbLf)
            aktuelleTextbox.SelectionStart = Startpos
        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler beim Entfernen des Kommentar " & ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Saves every tab whose title ends with "*". For each one, it finds the editor among the tab's
    ''' controls and saves its text with the category, description and key from the editor's
    ''' DataRow. The current state of radSelect is passed for every tab saved.
    ''' </summary>
    Private Sub Speichern()
        Try

            Dim speichernok As Boolean = False
            For Each mtab As TabPage In TabSQL.TabPages
                If mtab.Text.EndsWith("*") Then
                    For Each mctrl As Control In mtab.Controls
                        If TypeOf mctrl Is FCTB.FastColoredTextBox Then
                            'Suchen nach dem Wert mit dem entsprechenden Wert in der Stringstruture
                            Dim drSql As DataRow = DirectCast(mctrl.Tag, DataRow)

                            ' On success, the marker is trimmed and the tab counts as saved. A
                            ' failed save leaves the "*" in place, so the next save tries again.
                            If DBLayer.InsertSQL(m_ds, drSql.Item("kategorieid"), mctrl.Text, drSql.Item("beschreibung").ToString, drSql.Item("autoid"), True, radSelect.Checked) Then
                                ' The row is the node's Tag too, so a tab opened later shows the
                                ' saved text.
                                drSql.Item("sqlstatement") = mctrl.Text
                                mtab.Text = mtab.Text.TrimEnd("*"c)
                                mtab.Text = mtab.Text.TrimEnd(" "c)
                                speichernok = True
                            End If
                        End If
                    Next
                End If
            Next

            ' The success message appears only if at least one tab was saved. The save button is
            ' switched off either way.
            If speichernok Then
                MsgBox("Speichern erfolgreich", MsgBoxStyle.Information)
            End If
            cmdSave.Enabled = False
        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler beim Speichern " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Starts dragging the node itself, which TreeView1_DragOver, TreeView1_DragDrop and
    ''' tbsql_DragDrop read back through the TreeNode format.
    ''' </summary>
    Public Sub TreeView1_ItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles trv1.ItemDrag
        DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    ' Accept a TreeNode being dragged.
    Public Shadows Sub TreeView1_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles trv1.DragEnter
        ' Accepts only data that carries a TreeNode.
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) = True Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    ' Drop is moving a TreeNode.
    Public Sub TreeView1_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles trv1.DragOver
        ' Allows a drop only onto category nodes (Level 1). It moves the selection to the node
        ' under the mouse, and TreeView1_DragDrop takes that selection as the target.
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) = True Then
            Dim target As TreeView = sender
            ' Move only within the TreeView1 control.
            ' Retrieve the node at the drop location.
            Dim targetPoint As Point = target.PointToClient(New Point(e.X, e.Y))

            ' Retrieve the node at the drop location.
            Dim targetNode As TreeNode = target.GetNodeAt(targetPoint)
            ' Confirm that the node at the drop location is

            ' not the dragged node and not a descendant
            ' of the dragged node.
            If Not (target.SelectedNode Is targetNode) AndAlso targetNode IsNot Nothing AndAlso targetNode.Level = 1 Then
                ' Walking up from the target through its parents refuses a drop onto the dragged
                ' node itself or onto any node below it.
                target.SelectedNode = targetNode
                ' Retrieve the node that was dragged.
                Dim draggedNode As TreeNode = e.Data.GetData("System.Windows.Forms.TreeNode")

                ' Confirm that the node at the

                ' drop location is not a child of the dragged node.
                Do While Not targetNode Is Nothing
                    If targetNode Is draggedNode Then
                        ' If it is, return without setting
                        ' the drag-and-drop effects,
                        ' forcing the drop to fail.
                        e.Effect = DragDropEffects.None
                        Return
                    End If

                    ' Move to the targetNode parentNode.
                    targetNode = targetNode.Parent
                Loop
                ' Otherwise, allow the drop, and allow dragging.
                e.Effect = DragDropEffects.Move
            End If
        End If
    End Sub
    ' Drop node.
    Public Sub TreeView1_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles trv1.DragDrop
        ' Moves a statement node to the selected category and writes the new category key to
        ' t_daten_export.
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", True) = True Then
            Dim target As TreeView = sender
            Dim draggedNode As TreeNode = e.Data.GetData("System.Windows.Forms.TreeNode")

            'Wenn Node = null dann beenden
            If draggedNode.Tag Is Nothing Then
                ' Nodes without a Tag, such as the root and the categories, are not moved.
                Exit Sub
            End If

            Dim targetNode As TreeNode = target.SelectedNode
            ' The node has to leave its old collection before it is added again, because a
            ' TreeNode can belong to only one parent.
            draggedNode.Remove()
            If targetNode Is Nothing Then
                ' Without a target, the node goes to the top level and the database is not
                ' updated.
                target.Nodes.Add(draggedNode)
            Else
                'Knoten hinzufügen
                targetNode.Nodes.Add(draggedNode)
                Dim iup As New BLL.InsertUpateManager(m_ds, "t_daten_export")
                ' The target category's Name is its database key and becomes the statement's
                ' kategorieid.
                iup.AddDataParameter("kategorieid", targetNode.Name)
                iup.AddWhereParameter("autoid", draggedNode.Tag("autoid"))
                iup.PerformUpdate()

            End If

            draggedNode.EnsureVisible()
            target.SelectedNode = draggedNode
        End If
    End Sub

    '=====================================================================================================================
#End Region

    ''' <summary>
    ''' Any click on a node starts renaming it. BeforeLabelEdit stops this for the root, and
    ''' AfterLabelEdit switches LabelEdit off again.
    ''' </summary>
    Private Sub trv1_MouseClick(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles trv1.MouseClick
        trv1.LabelEdit = True
        m_node = trv1.GetNodeAt(e.X, e.Y)
        If m_node IsNot Nothing Then
            m_node.BeginEdit()
        End If
    End Sub

    Private Sub trv1_BeforeLabelEdit(sender As System.Object, e As System.Windows.Forms.NodeLabelEditEventArgs) Handles trv1.BeforeLabelEdit
        Try
            ' The root node (Level 0) keeps its title.
            If e.Node.Level = 0 Then
                e.CancelEdit = True
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler trv1_BeforeLabelEdit" & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Stores a new name for a category (Level 1) or a statement (Level 2) under the key in the
    ''' node's Name. e.Label is Nothing when the edit is left without a change, and nothing happens
    ''' then.
    ''' </summary>
    Private Sub trv1_AfterLabelEdit(sender As System.Object, e As System.Windows.Forms.NodeLabelEditEventArgs) Handles trv1.AfterLabelEdit
        Try

            If e.Label IsNot Nothing Then
                If e.Label.Length > 0 Then
                    ' Names must not be empty and must not contain @ . , or !. A rejected name is
                    ' cancelled, reported, and the edit is reopened for another try.
                    If e.Label.IndexOfAny(New Char() {"@"c, "."c, ","c, "!"c}) = -1 Then
                        'Knoten nummer 1
                        If e.Node.Level = 1 Then
                            DBLayer.UpdateNodeLevel1(m_ds, e.Label, CInt(e.Node.Name))
                        ElseIf e.Node.Level = 2 Then
                            DBLayer.UpdateNodeLevel2(m_ds, e.Label, CInt(e.Node.Name))
                            ' Renames the selected editor tab and the node's row, which a tab
                            ' opened later takes its title from.
                            m_SelTabPage.Text = e.Label
                            DirectCast(e.Node.Tag, DataRow)("beschreibung") = e.Label
                        End If
                        ' EndEdit(False) accepts the new label after the database update.
                        e.Node.EndEdit(False)
                    Else
                        e.CancelEdit = True
                        MsgBox("Ungültiges Zeichen '@','.', ',', '!'", MsgBoxStyle.Information)
                        e.Node.BeginEdit()

                    End If
                Else
                    e.CancelEdit = True
                    MsgBox("Eintrag darf nicht leer sein.", MsgBoxStyle.Information)
                    e.Node.BeginEdit()
                End If
                trv1.LabelEdit = False
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler trv1_AfterLabelEdit" & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the node before showing a menu, because the menu handlers act on trv1.SelectedNode.
    ''' The root allows only adding a category. A category also allows adding a statement and
    ''' deleting the category. A statement gets the delete menu.
    ''' </summary>
    Private Sub trv1_NodeMouseClick(sender As System.Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles trv1.NodeMouseClick
        Try
            trv1.SelectedNode = e.Node
            If e.Button = Windows.Forms.MouseButtons.Right Then
                If e.Node.Level = 0 Then
                    cmsExport.Show(sender, e.Location.X, e.Location.Y)
                    add_kat.Enabled = True
                    add_sql.Enabled = False
                    delKat.Enabled = False
                ElseIf e.Node.Level = 1 Then
                    cmsExport.Show(sender, e.Location.X, e.Location.Y)
                    add_kat.Enabled = True
                    add_sql.Enabled = True
                    delKat.Enabled = True
                ElseIf e.Node.Level = 2 Then
                    cmsDelete.Show(sender, e.Location.X, e.Location.Y)
                End If

            ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
                'nicht Mehr notwendig
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler beim trv1 Mousclick" & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Node that was highlighted when the tree last lost focus. TreeView1_AfterSelect restores its
    ''' colours once the selection changes.
    ''' </summary>
    Public previousSeletedNode As TreeNode
    'Hier wird nur die Farbe des Selektierten Items angepasst
    Private Sub TreeView1_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles trv1.Validating
        ' Colours the selected node while the tree is validated as focus leaves it, so the current
        ' statement stays visible.
        Try
            If trv1.SelectedNode IsNot Nothing Then
                trv1.SelectedNode.BackColor = Color.LightBlue
                trv1.SelectedNode.ForeColor = Color.White
                previousSeletedNode = trv1.SelectedNode
            End If

        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler bei der Validierung " & ex.Message, ex)
        End Try
    End Sub

    Private Sub TreeView1_AfterSelect(sender As System.Object, e As System.Windows.Forms.TreeViewEventArgs) Handles trv1.AfterSelect
        ' Puts the previously highlighted node back to the tree's own colours.
        If previousSeletedNode IsNot Nothing Then
            previousSeletedNode.BackColor = trv1.BackColor
            previousSeletedNode.ForeColor = trv1.ForeColor
        End If
    End Sub

    ''' <summary>
    ''' Depth-first search by node text equal to m_Katname. Every match is expanded and selected, so
    ''' the last match in tree order ends up selected. Callers then start editing trv1.SelectedNode.
    ''' </summary>
    Private Sub FindKnotenRekursion(trv As TreeNodeCollection)
        Try
            For Each t As TreeNode In trv
                ' Because each match overwrites the selection, the newest node found wins when it
                ' comes last. For example, add_kat appends its "__" category at the end and so
                ' gets selected.
                If t.Text = m_Katname Then
                    t.Expand()
                    trv1.SelectedNode = t
                End If
                If t.Nodes.Count > 0 Then
                    FindKnotenRekursion(t.Nodes)
                End If
            Next
        Catch ex As Exception
            MsgBox("Fehler " & ex.Message, MsgBoxStyle.Exclamation)
        End Try
    End Sub

    Private Sub tbBezeichnung_TextChanged(sender As System.Object, e As System.EventArgs)
        ' Any change to a description makes saving possible.
        cmdSave.Enabled = True
    End Sub

    ''' <summary>
    ''' Edits in the default editor allow saving and running, but they do not add the change marker
    ''' to its tab.
    ''' </summary>
    Private Sub tbSql_TextChanged(sender As System.Object, e As System.EventArgs) Handles tbsql.TextChanged
        cmdSave.Enabled = True
        cmdAusfuehren.Enabled = True
    End Sub

    ''' <summary>
    ''' Ctrl+S saves all marked tabs without asking, and Ctrl+R runs the editor text. The modifiers
    ''' must be exactly Control, so Ctrl+Shift+S does nothing.
    ''' </summary>
    Private Sub tbSql_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles tbsql.KeyDown
        If e.KeyCode = Keys.S AndAlso e.Modifiers = Keys.Control Then
            Call Speichern()
        ElseIf e.Modifiers = Keys.Control AndAlso e.KeyCode = Keys.R Then
            Call LoadDGDaten()
        End If
    End Sub

    Private Sub tbsql_PreviewKeyDown(sender As Object, e As PreviewKeyDownEventArgs) Handles tbsql.PreviewKeyDown

    End Sub

    ''' <summary>
    ''' The execute button's icon shows whether the next run is treated as a query or as an execute.
    ''' </summary>
    Private Sub radSelect_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles radSelect.CheckedChanged
        If radSelect.Checked Then
            cmdAusfuehren.Image = My.Resources.icon_event
        Else
            cmdAusfuehren.Image = My.Resources.icon_Execute
        End If
    End Sub

    ''' <summary>
    ''' Records the caret when the editor loses focus, which happens when the user starts dragging
    ''' from the table tree. tbsql_DragDrop inserts at this offset, not at the mouse position. The
    ''' caret is read from the editor that is left, the sender.
    ''' </summary>
    Private Sub tbsql_Leave(sender As System.Object, e As System.EventArgs) Handles tbsql.Leave
        Try
            Dim verlassen As FCTB.FastColoredTextBox = DirectCast(sender, FCTB.FastColoredTextBox)
            m_tbsqlCursorPos = verlassen.SelectionStart
            m_tbsqlZeile = verlassen.SelectionLength
        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Records the newly selected tab and sets the radio buttons from the statement's stored
    ''' isSelectStatement flag. A missing row or a DBNull flag leaves the radio buttons as they are.
    ''' </summary>
    Private Sub TabSQL_TabIndexChanged(sender As System.Object, e As System.EventArgs) Handles TabSQL.Selecting
        Try
            m_SelTabPage = TabSQL.SelectedTab
            If m_SelTabPage IsNot Nothing Then
                'alle Details zum SQL-Statement laden
                Dim autoid As String = TabSQL.SelectedTab.Tag
                Dim dtDetails As DataTable = DBLayer.GetSQLDetailsByAutoID(m_ds, autoid)
                If dtDetails.Rows.Count > 0 Then
                    If Not IsDBNull(dtDetails.Rows(0)("isSelectStatement")) Then
                        If dtDetails.Rows(0)("isSelectStatement") Then
                            radSelect.Checked = True
                            radExecutes.Checked = False
                        Else
                            radSelect.Checked = False
                            radExecutes.Checked = True
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Creates the statement in the database first to get its key. It then adds a matching node
    ''' with the placeholder name "__" and opens it for renaming. The new statement opens in a tab
    ''' of its own with an empty editor, so tbsql keeps its text. cmdSave is switched off further
    ''' down so the new empty entry does not count as a change.
    ''' </summary>
    Private Sub add_sql_Click(sender As System.Object, e As System.EventArgs) Handles add_sql.Click
        'In der Datenbank den neuen Eintrag anlegen
        Dim NewKey As String = CStr(DBLayer.InsertSQL(m_ds, "__", CInt(trv1.SelectedNode.Name)))

        'Knoten erstellen
        Dim neuKnoten As New TreeNode
        neuKnoten.Name = NewKey
        neuKnoten.Text = "__"
        neuKnoten.SelectedImageIndex = 2
        neuKnoten.ImageIndex = 2

        ' The row has exactly the columns that trv1_AfterSelect, Speichern and SaveFSCBox read, so
        ' the new node behaves like one loaded from the database.
        Dim dt As New DataTable
        dt.Columns.Add("autoid")
        dt.Columns.Add("beschreibung")
        dt.Columns.Add("sqlstatement")
        dt.Columns.Add("kategorieid")
        Dim dr As DataRow = dt.NewRow
        dr.Item("autoid") = NewKey
        dr.Item("beschreibung") = "__"
        dr.Item("sqlstatement") = ""
        ' The category key comes from the selected node's Name, which is the parent of the new
        ' statement.
        dr.Item("kategorieid") = trv1.SelectedNode.Name

        neuKnoten.Tag = dr

        'Knoten hinzufügen
        trv1.SelectedNode.Nodes.Add(neuKnoten)
        ' FindKnotenRekursion finds the new node by this placeholder text among the category's
        ' children. The new node is added last, so it is the one that ends up selected.
        m_Katname = "__"

        'ChangedSetzen ausschalten
        cmdSave.Enabled = False

        'Hier sollte nach dem neuen Tabpage gesucht werden
        FindKnotenRekursion(trv1.SelectedNode.Nodes)
        ' Selecting the node has already opened its tab through trv1_AfterSelect, and editing now
        ' starts on the new node.
        trv1.SelectedNode.BeginEdit()
    End Sub

    ''' <summary>
    ''' Creates a category with the placeholder name "__" in the database, appends its node under
    ''' the root with the new key, selects it and opens it for renaming. The node has no Tag, so it
    ''' cannot be dragged and it opens no tab.
    ''' </summary>
    Private Sub add_kat_Click(sender As System.Object, e As System.EventArgs) Handles add_kat.Click
        Try
            Dim Kat As String = "__"
            Dim AutoIDKat As String = CStr(DBLayer.InsertKategorie(m_ds, Kat))
            trv1.Nodes(0).Nodes.Add(AutoIDKat, Kat, 1, 1)
            m_Katname = Kat
            ' The new category is the last node in depth-first order, so the search selects it
            ' even if other "__" nodes exist.
            FindKnotenRekursion(trv1.Nodes)
            trv1.SelectedNode.BeginEdit()
        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler beim Hinzüfgen einer Kategorie " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' After the user confirms, it closes the statement's tab, deletes the statement in the
    ''' database, rebuilds the tree and selects the old parent category again by its name.
    ''' </summary>
    Private Sub cmsSqlDel_Click(sender As System.Object, e As System.EventArgs) Handles cmsSqlDel.Click
        Try
            Dim msg As MsgBoxResult = MsgBox("Wollen Sie das SQL-Statement wirklich löschen?", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
            If msg = MsgBoxResult.Yes Then
                ' The statement's own tab is closed, whichever tab is selected. A statement that
                ' has no open tab leaves the tabs as they are.
                Dim sqlId As Integer = CInt(trv1.SelectedNode.Name)
                ' The key is looked up in the dictionary, which gives the editor, and the editor's
                ' Parent gives the tab to remove.
                If m_DicOfSqlTextboxes.ContainsKey(sqlId) Then
                    TabSQL.TabPages.Remove(m_DicOfSqlTextboxes.Item(sqlId).Parent)
                    m_DicOfSqlTextboxes.Remove(sqlId)
                End If
                DBLayer.DeleteSQLByAutoid(m_ds, sqlId)
                ' The parent's text is read before Remove, because a removed node has no parent
                ' any more.
                m_Katname = trv1.SelectedNode.Parent.Text
                trv1.SelectedNode.Remove()

                ' The full reload replaces the tree. If two categories share a name,
                ' FindKnotenRekursion selects the later one.
                LoadTree()
                FindKnotenRekursion(trv1.Nodes)

            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler beim Löschen des SQL " & ex.Message, ex)
        End Try
    End Sub

    Private Sub delKat_Click(sender As System.Object, e As System.EventArgs) Handles delKat.Click
        Try
            Dim msg As MsgBoxResult = MsgBox("Wollen Sie die Kategorie wirklich löschen?. " & vbNewLine & "Die zugehörigen SQLs werden ebenfalls gelöscht.", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
            If msg = MsgBoxResult.Yes Then
                ' The node is removed only if the database reports that the delete succeeded.
                If DBLayer.DeleteKategorieByKategorieID(m_ds, CInt(trv1.SelectedNode.Name)) Then
                    trv1.SelectedNode.Remove()
                End If
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler beim Löschen der Kategorie. " & ex.Message, ex)
        End Try
    End Sub

    'Das aktuelle Tab schließen
    Private Sub cmnClose_Click(sender As System.Object, e As System.EventArgs) Handles cmnClose.Click
        Try
            'Schild, Tab das hinter SQL-Ausführen angelegt wird, nicht löschen. Anschließend gibt es einen Fehler
            If m_SelTabPage.Text <> "SQL" Then
                If m_SelTabPage.Text.EndsWith("*") Then
                    Dim msg As MsgBoxResult = MsgBox("Wollen Sie die Änderungen speichern", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
                    If msg = MsgBoxResult.Yes Then
                        'Speichern
                        Call SaveFSCBox(False)
                    End If
                End If
                ' The dictionary entry and the tab are removed together, which keeps the
                ' key-to-editor mapping in step with the open tabs.
                m_DicOfSqlTextboxes.Remove(m_SelTabPage.Tag)
                TabSQL.TabPages.Remove(m_SelTabPage)
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler beim Schließen " & ex.Message, ex)
        End Try
    End Sub
    'Schließt alle TAbs (außer SQl-Ausführen)
    Private Sub cmnAlleSchliessen_Click(sender As System.Object, e As System.EventArgs) Handles cmnAlleSchliessen.Click
        Try
            ' The loop walks a copy of the tab list, because removing pages from the live
            ' collection during For Each would break the enumeration.
            For Each T As TabPage In TabSQL.TabPages.Cast(Of TabPage).ToList()
                If T.Text <> "SQL" Then
                    ' SaveFSCBox works on m_SelTabPage, so this field is pointed at each tab
                    ' before it is saved and removed.
                    m_SelTabPage = T
                    If m_SelTabPage.Text.EndsWith("*") Then
                        Dim msg As MsgBoxResult = MsgBox("Wollen Sie die Änderungen (" & m_SelTabPage.Text & ") speichern", MsgBoxStyle.Question + MsgBoxStyle.YesNo)
                        If msg = MsgBoxResult.Yes Then
                            'Speichern
                            Call SaveFSCBox(False)
                        End If
                    End If
                    m_DicOfSqlTextboxes.Remove(m_SelTabPage.Tag)
                    TabSQL.TabPages.Remove(m_SelTabPage)
                End If
            Next


        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler beim Schließen von allen Fenstern " & vbNewLine & ex.Message, ex)
        End Try
    End Sub


    'Speichert das aktuelle Tab
    Private Sub cmnSpeichern_Click(sender As System.Object, e As System.EventArgs) Handles cmnSpeichern.Click
        Try
            ' True makes SaveFSCBox confirm a successful save with a message.
            Call SaveFSCBox(True)
        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler beim Speichern " & ex.Message, ex)
        End Try

    End Sub
    'Speichert den akutellen SQL-STring
    Private Sub SaveFSCBox(Bestaetigung As Boolean)
        Try
            If m_SelTabPage.Text <> "SQL" Then
                Dim drSql As DataRow = DirectCast(m_DicOfSqlTextboxes.Item(m_SelTabPage.Tag).Tag, DataRow)
                If DBLayer.InsertSQL(m_ds, drSql("kategorieid"), m_DicOfSqlTextboxes.Item(m_SelTabPage.Tag).Text, drSql.Item("beschreibung").ToString, drSql.Item("autoid"), True, radSelect.Checked) Then
                    ' Keeps the shared DataRow in step with the database, so a tab opened later
                    ' for this statement shows the saved text.
                    drSql.Item("sqlstatement") = m_DicOfSqlTextboxes.Item(m_SelTabPage.Tag).Text
                    m_SelTabPage.Text = m_SelTabPage.Text.TrimEnd("*"c)
                    m_SelTabPage.Text = m_SelTabPage.Text.TrimEnd(" "c)
                    If Bestaetigung Then
                        MsgBox("Speichern erfolgreich", MsgBoxStyle.Information)
                    End If
                End If
            Else
                Dim dia As New FAuswahlKategorie(m_ds)
                dia.StartPosition = FormStartPosition.CenterParent
                Dim dlresult As DialogResult = dia.ShowDialog
                If dlresult = Windows.Forms.DialogResult.OK Then

                    'neuen Eintrag in Struktur einfügen
                    Dim katid As Integer = dia.SelKat
                    Dim bez As String = dia.SQLName
                    ' The first call creates the empty record and returns its key. The second call
                    ' then stores the editor text and the kind under that key.
                    Dim neuAutoID As String = CStr(DBLayer.InsertSQL(m_ds, bez, katid))

                    If DBLayer.InsertSQL(m_ds, katid, m_DicOfSqlTextboxes.Item(m_SelTabPage.Tag).Text, bez, CInt(neuAutoID), True, radSelect.Checked) Then
                        m_SelTabPage.Text = m_SelTabPage.Text.TrimEnd("*"c)
                        m_SelTabPage.Text = m_SelTabPage.Text.TrimEnd(" "c)
                        If Bestaetigung Then
                            MsgBox("Speichern erfolgreich", MsgBoxStyle.Information)
                        End If
                        'Baum aktualisieren
                        Call LoadTree()
                    End If
                End If
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler beim Speichern " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Checks the statement kind chosen by the radio buttons against the matching policy and stores
    ''' the kind in m_sqlArt as a side effect. Text of only blanks and line breaks is rejected as
    ''' empty. It returns False after writing a message, and LoadDGDaten and the export buttons stop
    ''' then.
    ''' </summary>
    Private Function tbSqlUeberpruefung(SqlSatement As String) As Boolean
        Try
            'Löschen von Newlines und führenden Leereinträgen
            SqlSatement = SqlSatement.ToLower.TrimStart()

            If SqlSatement <> String.Empty Then
                If radSelect.Checked Then
                    m_sqlArt = enum_SQLArt.Select
                ElseIf radExecutes.Checked Then
                    m_sqlArt = enum_SQLArt.Executes
                End If
                ' The kind decides which policy is checked: SELECT is tested against the select
                ' policy, and every other kind against the execute policy.
                If m_sqlArt = enum_SQLArt.Select Then
                    'Berechtigung prüfen
                    If m_SecPolicySelect.GroupLevel < 1000 Then
                        'OK
                    Else
                        'Meldung
                        MeldungAusgabeText("Keine Berechtigung zum Ausführen des Select Statements", Color.Red)
                        Return False
                    End If

                Else

                    If m_SecPolicyExecute.GroupLevel < 1000 Then
                        'OK
                    Else
                        'Meldung
                        MeldungAusgabeText("Keine Berechtigung zum Ausführen des ExecuteSQL", Color.Red)
                        Return False
                    End If

                End If
            Else
                'Meldung
                MeldungAusgabeText("Kein gültiges SQL-Statement", Color.Red)
                ' The grid is cleared only in the empty case. A permission failure leaves the old
                ' result visible.
                dgStamm.DataSource = Nothing
                Return False
            End If

            Return True
        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler bei der SQL-Überprüfung." & ex.Message, ex)
            ' An exception also counts as a failed check, so no caller runs or exports anything
            ' then.
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Replaces the message log with one text and shows the same text, in the given colour, in the
    ''' label.
    ''' </summary>
    Private Sub MeldungAusgabeText(Meldungstext As String, Farbe As Color)
        tbMeldungen.Text = Meldungstext
        lbErgebnis.ForeColor = Farbe
        lbErgebnis.Text = Meldungstext
    End Sub

    ''' <summary>
    ''' Like MeldungAusgabeText, but appends the text as a new line to the log instead of replacing
    ''' it.
    ''' </summary>
    Private Sub MeldungAusgabeAppendText(Meldungstext As String, Farbe As Color)
        tbMeldungen.Text &= Meldungstext & vbNewLine
        lbErgebnis.ForeColor = Farbe
        lbErgebnis.Text = Meldungstext
    End Sub

    ''' <summary>
    ''' Builds the browse tree from the SQL Server catalog views. Tables go under
    ''' trv_tabellen.Nodes(0) as schema, table and column, and views go under Nodes(1) as schema and
    ''' view. Both top nodes must already exist. Only schemas that hold at least one table or view
    ''' appear, because of the inner joins.
    ''' </summary>
    Private Sub LoadTreeTabelle()
        Try
            Dim sQueryTables As String = ""
            sQueryTables &= "select distinct s.name,s.schema_id from  sys.schemas s" & vbNewLine
            sQueryTables &= "inner join sys.tables t on s.schema_id = t.schema_id" & vbNewLine

            ' Each schema appears once per list because of DISTINCT. The schema_id is kept to
            ' query its tables and views.
            Dim dtTables As DataTable = m_ds.RunQuery(sQueryTables)

            Dim sQueryViews As String = ""
            sQueryViews &= "select distinct s.name,s.schema_id from  sys.schemas s" & vbNewLine
            sQueryViews &= "inner join sys.views v on v.schema_id = s.schema_id" & vbNewLine

            Dim dtViews As DataTable = m_ds.RunQuery(sQueryViews)

            'Table füllen
            For Each drTable As DataRow In dtTables.Rows
                Dim trvNameSpace As New TreeNode
                trvNameSpace.Text = drTable("name")
                'Schema_id
                trvNameSpace.Tag = drTable
                Dim sQueryTable As String = ""
                sQueryTable &= "select *, t.name as tablename from sys.tables as t" & vbNewLine
                sQueryTable &= "where t.schema_id=" & drTable("schema_id") & vbNewLine
                sQueryTable &= "order by t.name" & vbNewLine

                ' One query per schema and one per table, so the load time grows with the number
                ' of objects in the database.
                Dim dtSubTable As DataTable = m_ds.RunQuery(sQueryTable)

                For Each drSubTable As DataRow In dtSubTable.Rows
                    Dim trvTable As New TreeNode
                    trvTable.Text = drSubTable("tablename")
                    'Table id
                    trvTable.Tag = drSubTable
                    trvTable.ImageIndex = 3
                    trvTable.SelectedImageIndex = 3

                    Dim sQueryColumns As String = ""
                    sQueryColumns &= "select *,c.name as colname from sys.columns as c" & vbNewLine
                    ' Columns are found through the table's object_id from its sys.tables row.
                    sQueryColumns &= "where c.object_id=" & drSubTable("object_id") & vbNewLine
                    'Query ausführen mit der Übergabe des schemanames
                    Dim dtSubColumn As DataTable = m_ds.RunQuery(sQueryColumns)

                    For Each drColumn As DataRow In dtSubColumn.Rows
                        Dim trvColumn As New TreeNode
                        trvColumn.Text = drColumn("colname")
                        'Table id
                        trvColumn.Tag = drColumn
                        trvColumn.ImageIndex = 4
                        trvColumn.SelectedImageIndex = 4
                        'column der tabelle hinzufügen
                        trvTable.Nodes.Add(trvColumn)
                    Next

                    'table der schema name hinzufügen
                    trvNameSpace.Nodes.Add(trvTable)
                Next
                'treenode hinzufügen
                trv_tabellen.Nodes(0).Nodes.Add(trvNameSpace)
            Next

            ' Views get schema and view levels only, with no column level below them.
            For Each drViews As DataRow In dtViews.Rows
                Dim trvNameSpace As New TreeNode
                trvNameSpace.Text = drViews("name")
                trvNameSpace.Tag = drViews
                Dim sQuery As String = ""
                sQuery &= "select *, v.name as viewname from sys.views as v" & vbNewLine
                sQuery &= "where v.schema_id=" & drViews("schema_id") & vbNewLine
                sQuery &= "order by v.name" & vbNewLine

                Dim dtSubTable As DataTable = m_ds.RunQuery(sQuery)

                For Each drSubTable As DataRow In dtSubTable.Rows
                    Dim trvTable As New TreeNode
                    trvTable.Text = drSubTable("viewname")
                    trvTable.Tag = drSubTable
                    trvTable.ImageIndex = 5
                    trvTable.SelectedImageIndex = 5

                    'treenode hinzufügen
                    trvNameSpace.Nodes.Add(trvTable)
                Next
                'treenode hinzufügen
                trv_tabellen.Nodes(1).Nodes.Add(trvNameSpace)

                'Dafür sorgen, dass Views was anders anzeigen
                trv_tabellen.Nodes(1).ImageIndex = 1
                trv_tabellen.Nodes(1).SelectedImageIndex = 1
            Next
        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler beim Befüllen des Tabellenbaumes " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Dragging from the object tree starts a move of the node, which tbsql_DragDrop inserts as
    ''' text.
    ''' </summary>
    Public Sub trv_tabellen_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles trv_tabellen.ItemDrag
        DoDragDrop(e.Item, DragDropEffects.Move)
    End Sub

    ' Accept a TreeNode being dragged.
    Public Shadows Sub trv_tabellen_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles trv_tabellen.DragEnter

    End Sub
    ' Drop is moving a TreeNode.
    Public Sub trv_tabellen_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles trv_tabellen.DragOver
        e.Effect = DragDropEffects.Move
    End Sub

    'Insert Ablauf Drop Over dann innerhalb Drop
    Public Shadows Sub tbsql_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles tbsql.DragEnter
        ' The editor accepts any drag, and tbsql_DragDrop reads the node back from the data.
        e.Effect = DragDropEffects.Move
    End Sub

    ''' <summary>
    ''' Inserts the dragged node's text into the active tab's editor at the offset that tbsql_Leave
    ''' recorded. Column names go in plain, and any other node text goes in brackets. For example,
    ''' dropping table Kunden on "select * from " at offset 14 gives "select * from [Kunden]".
    ''' </summary>
    Public Shadows Sub tbsql_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles tbsql.DragDrop
        Try
            Dim draggedNode As TreeNode = e.Data.GetData("System.Windows.Forms.TreeNode")
            Dim dr As DataRow = DirectCast(draggedNode.Tag, DataRow)

            'ID der Tabellenspalte ist relevant (eine Tabelle hat das Feld ID nicht)
            Dim sDraggedText As String = draggedNode.Text
            ' The target is the editor of the selected tab, looked up again here, not necessarily
            ' the editor that raised the event.
            AktuelleFastColorTextboxSetzen()

            ' Only column rows have column_id, so only column names are inserted without brackets.
            If dr.Table.Columns.Contains("column_id") = True Then
                Dim sEditorText As String = m_SelectedFSCBox.Text
                sEditorText = sEditorText.Insert(m_tbsqlCursorPos, sDraggedText)
                m_SelectedFSCBox.Text = sEditorText
            Else
                Dim sEditorText As String = m_SelectedFSCBox.Text

                sEditorText = sEditorText.Insert(m_tbsqlCursorPos, "[" & sDraggedText & "]")
                m_SelectedFSCBox.Text = sEditorText

            End If


        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Selects the clicked node and enables menu entries by node kind. "Show all" and "top 100" are
    ''' enabled for tables and columns, and "ALTER statement" for views. Nodes without a Tag row get
    ''' everything switched off.
    ''' </summary>
    Private Sub trv_tabellen_NodeMouseClick(sender As Object, e As System.Windows.Forms.TreeNodeMouseClickEventArgs) Handles trv_tabellen.NodeMouseClick
        Dim Node As TreeNode = trv_tabellen.GetNodeAt(e.X, e.Y)
        trv_tabellen.SelectedNode = Node
        Dim dr As DataRow = DirectCast(Node.Tag, DataRow)

        'alle anzeigen / 100 zeigen für Tabellen und Views
        If dr IsNot Nothing Then
            If dr.Table.Columns.Contains("column_id") = True OrElse dr.Table.Columns.Contains("tablename") Then
                cmnAlleAnzeigen.Enabled = True
                cmnu100Anzeigen.Enabled = True
            Else
                cmnAlleAnzeigen.Enabled = False
                cmnu100Anzeigen.Enabled = False
            End If

            'Alter Statement
            If dr.Table.Columns.Contains("viewname") = True Then
                cmnuAlterStatement.Enabled = True
            Else
                cmnuAlterStatement.Enabled = False
            End If
        Else
            cmnAlleAnzeigen.Enabled = False
            cmnu100Anzeigen.Enabled = False
            cmnuAlterStatement.Enabled = False
        End If


    End Sub

    ''' <summary>
    ''' Builds a SELECT of all bracketed columns of the table, or of the column's parent table,
    ''' writes it into the active editor and runs it at once. The run uses whatever kind the radio
    ''' buttons currently show.
    ''' </summary>
    Private Sub cmnAlleAnzeigen_Click(sender As Object, e As EventArgs) Handles cmnAlleAnzeigen.Click
        Try
            Dim Node As TreeNode = trv_tabellen.SelectedNode
            Dim dr As DataRow = DirectCast(Node.Tag, DataRow)
            Dim sQuerySource As String = ""
            Dim Tabname As String = ""
            Dim sColumns As String = ""
            If dr.Table.Columns.Contains("column_id") = True Then
                ' For a column node the parent is the table. The table name is used without its
                ' schema.
                Tabname = Node.Parent.Text

            Else
                Tabname = Node.Text

            End If

            'Erstellung des SQL-Statements zum Auslesen der Spalten
            Dim dt As DataTable = BLL.FMCommon.GetColumnsFromTable(m_ds, Tabname)
            'Alle Columnsnamen auslesen udn einen String zusammenbauen
            For Each drColumn As DataRow In dt.Rows
                ' For example, the columns Id and Name give "select [Id],[Name]" followed by a
                ' line break and "from Kunden".
                sColumns &= "[" & drColumn("column_name").ToString & "],"
            Next
            'Endbearbeitung
            sColumns = sColumns.TrimEnd(",") & vbNewLine
            'SQL Zusammenbau
            sQuerySource = "select " & sColumns & " from " & Tabname

            AktuelleFastColorTextboxSetzen()
            'Query ausgeben
            m_SelectedFSCBox.Text = sQuerySource

            'Danach sollten automatisch die Daten abgerufen werden
            cmdAusfuehren_Click(Nothing, Nothing)

        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same as cmnAlleAnzeigen_Click, but limited to the first 100 rows and with the column names
    ''' left unbracketed.
    ''' </summary>
    Private Sub cmnu100Anzeigen_Click(sender As Object, e As EventArgs) Handles cmnu100Anzeigen.Click
        Try
            Dim Node As TreeNode = trv_tabellen.SelectedNode
            Dim dr As DataRow = DirectCast(Node.Tag, DataRow)
            Dim sQuerySource As String = ""
            Dim Tabname As String = ""
            Dim sColumns As String = ""
            If dr.Table.Columns.Contains("column_id") = True Then
                Tabname = Node.Parent.Text

            Else
                Tabname = Node.Text

            End If
            'Erstellung des SQL-Statements zum Auslesen der Spalten
            Dim dt As DataTable = BLL.FMCommon.GetColumnsFromTable(m_ds, Tabname)
            'Alle Columnsnamen auslesen udn einen String zusammenbauen
            For Each drColumn As DataRow In dt.Rows
                ' For example, the columns Id and Name give "select top 100 Id,Name" followed by a
                ' line break and "from Kunden".
                sColumns &= drColumn("column_name").ToString & ","
            Next
            'Endbearbeitung
            sColumns = sColumns.TrimEnd(",") & vbNewLine
            'SQL Zusammenbau
            sQuerySource = "select top 100 " & sColumns & " from " & Tabname


            AktuelleFastColorTextboxSetzen()
            'Query ausgeben
            m_SelectedFSCBox.Text = sQuerySource

            'Danach sollten automatisch die Daten abgerufen werden
            cmdAusfuehren_Click(Nothing, Nothing)
        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler " & ex.Message, ex)
        End Try
    End Sub

    Private Sub cmdVerwaltung_Click(sender As System.Object, e As System.EventArgs) Handles cmdVerwaltung.Click
        ' Opens the management menu just inside the button's top-left corner.
        cmsVerwaltung.Show(sender, New Point(10, 10))
    End Sub

    ''' <summary>
    ''' Applies the chosen font to every open editor. The dialog result is not checked, so Cancel
    ''' leaves fd.Font at tbsql's font, and that font is then set on all editors.
    ''' </summary>
    Private Sub cmnSchriftart_Click(sender As System.Object, e As System.EventArgs) Handles cmnSchriftart.Click
        Try
            'Schriftart ändern
            Dim fd As New FontDialog
            fd.Font = tbsql.Font
            fd.ShowDialog()

            'Da actives_control direkt setzen
            For Each fcBox As FCTB.FastColoredTextBox In m_DicOfSqlTextboxes.Values
                fcBox.Font = fd.Font
            Next


        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler beim Auswählen der Schriftart " & ex.Message, ex)
        End Try
    End Sub

    Private Sub cmnuBerechtigung_Click(sender As System.Object, e As System.EventArgs) Handles cmnuBerechtigung.Click
        Try
            ' After the permissions dialog closes, the statement tree is rebuilt.
            ' m_ListOfErlSQLIDs is not read again here.
            Dim dia As New FZuweisen(m_ds)
            dia.StartPosition = FormStartPosition.CenterParent
            dia.ShowDialog()
            'Baum reuen laden
            Call LoadTree()
        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler " & ex.Message, ex)
        End Try
    End Sub

    'SQL-Datei importieren
    Private Sub cmnuImportSQL_Click(sender As Object, e As EventArgs) Handles cmnuImportSQL.Click
        Try
            Dim ofd As New OpenFileDialog
            ofd.Filter = "(*.txt)|*.txt|(*.sql)|*.sql|Alle Dateien (*.*)|*.*"
            ofd.ShowDialog()

            tbsql.Text = ""
            If ofd.FileName <> String.Empty Then
                For Each Line As String In IO.File.ReadAllLines(ofd.FileName)
                    tbsql.Text &= Line & vbNewLine
                Next
            End If

        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler beim Import des SQL " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' Each export needs a result in the grid, checks m_SelectStatement again with the current
    ''' radio state, and asks for a folder only if none is set yet. The placeholder extension xxx is
    ''' then replaced, so "Export.xxx" becomes "Export.pdf".
    ''' </summary>
    Private Sub cmdExportPDF_Click(sender As System.Object, e As System.EventArgs) Handles cmdExportPDF.Click

        'Nur ausführen wenn eine Berechtigung zum öffnen gegeben
        If dgStamm.Rows.Count > 0 Then
            If tbSqlUeberpruefung(m_SelectStatement) Then
                'Ausgabedatei festlegen
                FolderAuswahl("xxx")
                Exports.ExportPDF(m_ds, m_SelectStatement, tbFolderAusgabe.Text.Replace("xxx", "pdf"))
            End If
        Else
            MsgBox("Zuerst bitte das SQL-Ausführen.", MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' XLS export with the same guard and path scheme as the PDF export. This one also logs
    ''' exceptions.
    ''' </summary>
    Private Sub cmdExportXLS_Click(sender As System.Object, e As System.EventArgs) Handles cmdExportXLS.Click
        Try
            If dgStamm.Rows.Count > 0 Then
                If tbSqlUeberpruefung(m_SelectStatement) Then
                    'Ausgabedatei festlegen
                    FolderAuswahl("xxx")
                    Exports.ExportXLS(m_ds, m_SelectStatement, tbFolderAusgabe.Text.Replace("xxx", "xls"))
                End If
            Else
                MsgBox("Zuerst bitte das SQL-Ausführen.", MsgBoxStyle.Information)
            End If

        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler " & ex.Message, ex)
        End Try
    End Sub

    ''' <summary>
    ''' CSV export with the same guard and path scheme as the PDF export.
    ''' </summary>
    Private Sub cmdCSV_Click(sender As System.Object, e As System.EventArgs) Handles cmdCSV.Click
        If dgStamm.Rows.Count > 0 Then
            If tbSqlUeberpruefung(m_SelectStatement) Then
                'Ausgabedatei festlegen
                FolderAuswahl("xxx")
                Exports.ExportCSV(m_ds, m_SelectStatement, tbFolderAusgabe.Text.Replace("xxx", "csv"))
            End If
        Else
            MsgBox("Zuerst bitte das SQL-Ausführen.", MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' XML export with the same guard and path scheme as the PDF export.
    ''' </summary>
    Private Sub cmdXML_Click(sender As System.Object, e As System.EventArgs) Handles cmdXML.Click
        If dgStamm.Rows.Count > 0 Then
            If tbSqlUeberpruefung(m_SelectStatement) Then
                'Ausgabedatei festlegen
                FolderAuswahl("xxx")
                Exports.ExportXML(m_ds, m_SelectStatement, tbFolderAusgabe.Text.Replace("xxx", "xml"))
            End If
        Else
            MsgBox("Zuerst bitte das SQL-Ausführen.", MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' RTF export with the same guard and path scheme as the PDF export.
    ''' </summary>
    Private Sub cmdRTF_Click(sender As System.Object, e As System.EventArgs) Handles cmdRTF.Click
        If dgStamm.Rows.Count > 0 Then
            If tbSqlUeberpruefung(m_SelectStatement) Then
                'Ausgabedatei festlegen
                FolderAuswahl("xxx")
                Exports.ExportRTF(m_ds, m_SelectStatement, tbFolderAusgabe.Text.Replace("xxx", "rtf"))
            End If
        Else
            MsgBox("Zuerst bitte das SQL-Ausführen.", MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' HTML export with the same guard and path scheme as the PDF export.
    ''' </summary>
    Private Sub cmdHTML_Click(sender As System.Object, e As System.EventArgs) Handles cmdHTML.Click
        If dgStamm.Rows.Count > 0 Then
            If tbSqlUeberpruefung(m_SelectStatement) Then
                'Ausgabedatei festlegen
                FolderAuswahl("xxx")
                Exports.ExportHTML(m_ds, m_SelectStatement, tbFolderAusgabe.Text.Replace("xxx", "html"))
            End If
        Else
            MsgBox("Zuerst bitte das SQL-Ausführen.", MsgBoxStyle.Information)
        End If
    End Sub

    ''' <summary>
    ''' SQL script export with the same guard and path scheme as the PDF export.
    ''' </summary>
    Private Sub cmdSQL_Click(sender As System.Object, e As System.EventArgs) Handles cmdSQL.Click

        If dgStamm.Rows.Count > 0 Then
            If tbSqlUeberpruefung(m_SelectStatement) Then
                'Ausgabedatei festlegen
                FolderAuswahl("xxx")
                Exports.ExportSQLScript(m_ds, m_SelectStatement, tbFolderAusgabe.Text.Replace("xxx", "sql"))
            End If
        Else
            MsgBox("Zuerst bitte das SQL-Ausführen.", MsgBoxStyle.Information)
        End If

    End Sub

    ''' <summary>
    ''' Copies the bound table as text. The upper-cased column names are joined by ";", followed by
    ''' an empty line, and each row ends with ";". For example, a row 1,A under the columns Id and
    ''' Name gives "ID;NAME", a blank line, then "1;A;". An empty or missing table copies nothing
    ''' and shows no message.
    ''' </summary>
    Private Sub table2Clipboard_Click(sender As System.Object, e As System.EventArgs) Handles table2Clipboard.Click
        Try
            'tabelle in Zwischenablage kopieren
            Dim tb As String = ""
            Dim dt As DataTable = DirectCast(dgStamm.DataSource, DataTable)

            'Prüfen ob Liste leer ist
            If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                'Spaltennamen hinzufügen
                For Each tc As DataColumn In dt.Columns
                    tb &= tc.ColumnName.ToUpper & ";"
                Next
                tb = tb.TrimEnd(";"c) & vbNewLine & vbNewLine
                'Zeilen hinzufügen
                For Each dr As DataRow In dt.Rows
                    'pro zeile Spalten anfügen
                    For Each tc As DataColumn In dt.Columns
                        tb &= dr.Item(tc.ColumnName) & ";"
                    Next
                    tb &= vbNewLine 'nächste Zeile
                Next
                'Clipboard setzen
                TORTERIO.Utilites.Clipboard.SetText(tb)
                MsgBox("Speichern in die Zwischenablage war efolgreich.", MsgBoxStyle.Information)
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), " " & ex.Message, ex)
        End Try

    End Sub

    Private Sub cmdFolderAuswahl_Click(sender As System.Object, e As System.EventArgs) Handles cmdFolderAuswahl.Click
        Dim myFolderBrowserDialog As FolderBrowserDialog = New FolderBrowserDialog()
        ' The file name is always Export.xxx, and the export handlers put the real extension in
        ' place of xxx. Cancelling keeps the path set before.
        If myFolderBrowserDialog.ShowDialog() = DialogResult.OK Then
            tbFolderAusgabe.Text = myFolderBrowserDialog.SelectedPath & "\Export.xxx"
        End If
    End Sub

    ''' <summary>
    ''' Asks for the folder only while the path is empty, and names the file Export plus ext. Every
    ''' caller passes "xxx" and replaces it with its own extension afterwards.
    ''' </summary>
    Private Sub FolderAuswahl(ext As String)
        If tbFolderAusgabe.Text = String.Empty Then
            Dim myFolderBrowserDialog As FolderBrowserDialog = New FolderBrowserDialog()
            If myFolderBrowserDialog.ShowDialog() = DialogResult.OK Then
                tbFolderAusgabe.Text = myFolderBrowserDialog.SelectedPath & "\Export." & ext
            End If
        End If
    End Sub

    Private Sub cmdHelp_Click(sender As Object, e As System.EventArgs)
        PlugInManager.ShowHelp(Me, "ms-its:hilfesystem.chm::/Brandschutzmanagement.chm::/Brandschutz.htm#BrandUeberschrift")
    End Sub

    ''' <summary>
    ''' Points m_SelectedFSCBox at the active tab's editor. With no tab selected, it keeps the
    ''' previous editor. A failed lookup is logged and also keeps the previous editor.
    ''' </summary>
    Private Sub AktuelleFastColorTextboxSetzen()
        Try
            If m_SelTabPage IsNot Nothing Then
                m_SelectedFSCBox = m_DicOfSqlTextboxes.Item(m_SelTabPage.Tag)
            End If


        Catch ex As Exception
            LogHandler.ShowError(GetType(DatenExportMain), "Fehler beim Setzen der FastColoredBox " & ex.Message, ex)
        End Try
    End Sub

    Private Sub trv_tabellen_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles trv_tabellen.AfterSelect


    End Sub

    'Lädt das Treeview TAbellen beim ersten Auswählen
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        ' The object tree is built only the first time the page named TabPage2 is shown. The Tag
        ' "LOADED" marks that, and an unset Tag does not equal "LOADED", so the first visit loads
        ' the tree.
        If TabControl1.SelectedTab.Name = "TabPage2" AndAlso Not TabControl1.SelectedTab.Tag = "LOADED" Then
            LoadTreeTabelle()
            TabControl1.SelectedTab.Tag = "LOADED"
        End If
    End Sub

    ''' <summary>
    ''' Loads the selected view's definition into the default editor as an ALTER VIEW and switches
    ''' to execute mode, because the result is not a SELECT.
    ''' </summary>
    Private Sub AlterStatementAnzeigenToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles cmnuAlterStatement.Click
        ' The view's name is qualified with its schema, the parent node. Single quotes are doubled
        ' for the literal, so Kunden'Alt becomes Kunden''Alt.
        Dim sView As String = trv_tabellen.SelectedNode.Parent.Text & "." & trv_tabellen.SelectedNode.Text
        ' object_id resolves the schema-qualified name, and type 'V' limits the match to views.
        ' sys.sql_modules supplies the definition text.
        Dim sSQL As String = "select definition
																				from sys.objects     o
																				join sys.sql_modules m on m.object_id = o.object_id
																				where o.object_id = object_id('" & sView.Replace("'", "''") & "')
																				and o.type      = 'V'"
        Dim dt As DataTable = m_ds.RunQuery(sSQL)

        ' Switching the radio buttons also swaps the execute icon through
        ' radSelect_CheckedChanged.
        radExecutes.Checked = True
        radSelect.Checked = False
        'Regulärer Ausdruck um create zu ersetzen
        Dim sStatement As String = dt.Rows(0).Item("definition").ToString.Trim
        ' Every "CREATE VIEW" in the text is replaced, ignoring case, including any that appear
        ' later in the body.
        tbsql.Text = Regex.Replace(sStatement, "CREATE VIEW", "ALTER VIEW", RegexOptions.IgnoreCase)


    End Sub

    Private Sub cmsTabellen_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles cmsTabellen.Opening

    End Sub
End Class
