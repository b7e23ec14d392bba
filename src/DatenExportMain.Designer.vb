<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatenExportMain
    Inherits TORTERIO.PlugInLib.AbstractPlugInUC

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the UserControl Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the UserControl Designer
    'It can be modified using the UserControl Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("SQL-Statements")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Tabelle")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Sichten")
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DatenExportMain))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.panTop = New System.Windows.Forms.Panel()
        Me.panMain = New System.Windows.Forms.Panel()
        Me.panExport = New System.Windows.Forms.Panel()
        Me.TabExport = New System.Windows.Forms.TabControl()
        Me.Export = New System.Windows.Forms.TabPage()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.trv1 = New TORTERIO.TORTERIO_TreeView()
        Me.ImageListTrv = New System.Windows.Forms.ImageList(Me.components)
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.trv_tabellen = New TORTERIO.TORTERIO_TreeView()
        Me.cmsTabellen = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnAlleAnzeigen = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnu100Anzeigen = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuAlterStatement = New System.Windows.Forms.ToolStripMenuItem()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.TabSQL = New System.Windows.Forms.TabControl()
        Me.cmsClose = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnSpeichern = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnClose = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnAlleSchliessen = New System.Windows.Forms.ToolStripMenuItem()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.tbsql = New FastColoredTextBoxNS.FastColoredTextBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.cmdVerwaltung = New System.Windows.Forms.Button()
        Me.cmsVerwaltung = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnSchriftart = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuBerechtigung = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmnuImportSQL = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmdAusfuehren = New System.Windows.Forms.Button()
        Me.cmdKommentarEntfernen = New System.Windows.Forms.Button()
        Me.cmdKommentar = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.radExecutes = New System.Windows.Forms.RadioButton()
        Me.radSelect = New System.Windows.Forms.RadioButton()
        Me.table2Clipboard = New System.Windows.Forms.Button()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.tabErgebnis = New System.Windows.Forms.TabPage()
        Me.dgStamm = New TORTERIO.TORTERIO_DataGridView()
        Me.tabMeldung = New System.Windows.Forms.TabPage()
        Me.tbMeldungen = New System.Windows.Forms.TextBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.lbErgebnis = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.cmdFolderAuswahl = New System.Windows.Forms.Button()
        Me.tbFolderAusgabe = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmdSQL = New System.Windows.Forms.Button()
        Me.cmdHTML = New System.Windows.Forms.Button()
        Me.cmdExportPDF = New System.Windows.Forms.Button()
        Me.cmdXML = New System.Windows.Forms.Button()
        Me.cmdExportXLS = New System.Windows.Forms.Button()
        Me.cmdRTF = New System.Windows.Forms.Button()
        Me.cmdCSV = New System.Windows.Forms.Button()
        Me.Standard = New System.Windows.Forms.TabPage()
        Me.cmsExport = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.add_kat = New System.Windows.Forms.ToolStripMenuItem()
        Me.add_sql = New System.Windows.Forms.ToolStripMenuItem()
        Me.delKat = New System.Windows.Forms.ToolStripMenuItem()
        Me.hlp = New TORTERIO.BLL.TORTERIOHelpProvider()
        Me.cmsDelete = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmsSqlDel = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.panMain.SuspendLayout()
        Me.panExport.SuspendLayout()
        Me.TabExport.SuspendLayout()
        Me.Export.SuspendLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.cmsTabellen.SuspendLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.TabSQL.SuspendLayout()
        Me.cmsClose.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.tbsql, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.cmsVerwaltung.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.tabErgebnis.SuspendLayout()
        CType(Me.dgStamm, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabMeldung.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.cmsExport.SuspendLayout()
        Me.cmsDelete.SuspendLayout()
        Me.SuspendLayout()
        '
        'panTop
        '
        Me.panTop.BackColor = System.Drawing.SystemColors.Window
        Me.panTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panTop.Location = New System.Drawing.Point(0, 0)
        Me.panTop.Name = "panTop"
        Me.panTop.Size = New System.Drawing.Size(1051, 60)
        Me.panTop.TabIndex = 0
        '
        'panMain
        '
        Me.panMain.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panMain.Controls.Add(Me.panExport)
        Me.panMain.Location = New System.Drawing.Point(3, 66)
        Me.panMain.Name = "panMain"
        Me.panMain.Size = New System.Drawing.Size(1045, 576)
        Me.panMain.TabIndex = 7
        '
        'panExport
        '
        Me.panExport.Controls.Add(Me.TabExport)
        Me.panExport.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panExport.Location = New System.Drawing.Point(0, 0)
        Me.panExport.Name = "panExport"
        Me.panExport.Size = New System.Drawing.Size(1045, 576)
        Me.panExport.TabIndex = 49
        '
        'TabExport
        '
        Me.TabExport.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabExport.Controls.Add(Me.Export)
        Me.TabExport.Controls.Add(Me.Standard)
        Me.TabExport.Location = New System.Drawing.Point(3, 3)
        Me.TabExport.Name = "TabExport"
        Me.TabExport.SelectedIndex = 0
        Me.TabExport.Size = New System.Drawing.Size(1042, 570)
        Me.TabExport.TabIndex = 0
        '
        'Export
        '
        Me.Export.Controls.Add(Me.SplitContainer1)
        Me.Export.Controls.Add(Me.GroupBox2)
        Me.Export.Controls.Add(Me.GroupBox1)
        Me.Export.Location = New System.Drawing.Point(4, 22)
        Me.Export.Name = "Export"
        Me.Export.Padding = New System.Windows.Forms.Padding(3)
        Me.Export.Size = New System.Drawing.Size(1034, 544)
        Me.Export.TabIndex = 1
        Me.Export.Text = "Benutzerdefiniert"
        Me.Export.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TabControl1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.SplitContainer2)
        Me.SplitContainer1.Size = New System.Drawing.Size(1031, 453)
        Me.SplitContainer1.SplitterDistance = 254
        Me.SplitContainer1.TabIndex = 37
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Margin = New System.Windows.Forms.Padding(0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(254, 453)
        Me.TabControl1.TabIndex = 46
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.trv1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(246, 427)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Abfragen"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'trv1
        '
        Me.trv1.AllowDrop = True
        Me.trv1.BackColor = System.Drawing.Color.White
        Me.trv1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.trv1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trv1.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.trv1.ForeColor = TORTERIO.TORTERIO_Theming.Theming.CurrentTheme.TextColor
        Me.trv1.FullRowSelect = True
        Me.trv1.HotTracking = True
        Me.trv1.ImageIndex = 0
        Me.trv1.ImageList = Me.ImageListTrv
        Me.trv1.LabelEdit = True
        Me.trv1.Location = New System.Drawing.Point(3, 3)
        Me.trv1.Name = "trv1"
        TreeNode1.Name = "Root"
        TreeNode1.Text = "SQL-Statements"
        Me.trv1.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode1})
        Me.trv1.SelectedImageIndex = 0
        Me.trv1.ShowLines = False
        Me.trv1.Size = New System.Drawing.Size(240, 421)
        Me.trv1.TabIndex = 38
        '
        'ImageListTrv
        '
        Me.ImageListTrv.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageListTrv.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageListTrv.TransparentColor = System.Drawing.Color.Transparent
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.trv_tabellen)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(246, 387)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Tabellen"
        Me.TabPage2.UseVisualStyleBackColor = True
        Me.TabPage2.Visible = False
        '
        'trv_tabellen
        '
        Me.trv_tabellen.AllowDrop = True
        Me.trv_tabellen.BackColor = System.Drawing.Color.White
        Me.trv_tabellen.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.trv_tabellen.ContextMenuStrip = Me.cmsTabellen
        Me.trv_tabellen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trv_tabellen.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.trv_tabellen.ForeColor = TORTERIO.TORTERIO_Theming.Theming.CurrentTheme.TextColor
        Me.trv_tabellen.FullRowSelect = True
        Me.trv_tabellen.HotTracking = True
        Me.trv_tabellen.ImageIndex = 0
        Me.trv_tabellen.ImageList = Me.ImageListTrv
        Me.trv_tabellen.Location = New System.Drawing.Point(3, 3)
        Me.trv_tabellen.Name = "trv_tabellen"
        TreeNode2.Name = "RootNode"
        TreeNode2.Text = "Tabelle"
        TreeNode3.Name = "Views"
        TreeNode3.Text = "Sichten"
        Me.trv_tabellen.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode2, TreeNode3})
        Me.trv_tabellen.SelectedImageIndex = 0
        Me.trv_tabellen.ShowLines = False
        Me.trv_tabellen.Size = New System.Drawing.Size(240, 381)
        Me.trv_tabellen.TabIndex = 2
        '
        'cmsTabellen
        '
        Me.cmsTabellen.BackColor = System.Drawing.Color.White
        Me.cmsTabellen.DropShadowEnabled = False
        Me.cmsTabellen.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.cmsTabellen.ForeColor = TORTERIO.TORTERIO_Theming.Theming.CurrentTheme.TextColor
        Me.cmsTabellen.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnAlleAnzeigen, Me.cmnu100Anzeigen, Me.cmnuAlterStatement})
        Me.cmsTabellen.Name = "cmsTabellen"
        Me.cmsTabellen.Size = New System.Drawing.Size(225, 70)
        '
        'cmnAlleAnzeigen
        '
        Me.cmnAlleAnzeigen.Name = "cmnAlleAnzeigen"
        Me.cmnAlleAnzeigen.Size = New System.Drawing.Size(224, 22)
        Me.cmnAlleAnzeigen.Text = "Alle Zeilen anzeigen"
        '
        'cmnu100Anzeigen
        '
        Me.cmnu100Anzeigen.Name = "cmnu100Anzeigen"
        Me.cmnu100Anzeigen.Size = New System.Drawing.Size(224, 22)
        Me.cmnu100Anzeigen.Text = "Ersten 100 Zeilen anzeigen"
        '
        'cmnuAlterStatement
        '
        Me.cmnuAlterStatement.Name = "cmnuAlterStatement"
        Me.cmnuAlterStatement.Size = New System.Drawing.Size(224, 22)
        Me.cmnuAlterStatement.Text = "Alter-Statement anzeigen"
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.TabSQL)
        Me.SplitContainer2.Panel1.Controls.Add(Me.FlowLayoutPanel1)
        Me.SplitContainer2.Panel1.Controls.Add(Me.radExecutes)
        Me.SplitContainer2.Panel1.Controls.Add(Me.radSelect)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.table2Clipboard)
        Me.SplitContainer2.Panel2.Controls.Add(Me.TabControl2)
        Me.SplitContainer2.Panel2.Controls.Add(Me.Panel2)
        Me.SplitContainer2.Panel2.Controls.Add(Me.lbErgebnis)
        Me.SplitContainer2.Size = New System.Drawing.Size(773, 453)
        Me.SplitContainer2.SplitterDistance = 218
        Me.SplitContainer2.TabIndex = 0
        '
        'TabSQL
        '
        Me.TabSQL.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabSQL.ContextMenuStrip = Me.cmsClose
        Me.TabSQL.Controls.Add(Me.TabPage3)
        Me.TabSQL.Location = New System.Drawing.Point(9, 68)
        Me.TabSQL.Name = "TabSQL"
        Me.TabSQL.SelectedIndex = 0
        Me.TabSQL.Size = New System.Drawing.Size(761, 147)
        Me.TabSQL.TabIndex = 53
        '
        'cmsClose
        '
        Me.cmsClose.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnSpeichern, Me.cmnClose, Me.cmnAlleSchliessen})
        Me.cmsClose.Name = "cmsClose"
        Me.cmsClose.Size = New System.Drawing.Size(247, 70)
        '
        'cmnSpeichern
        '
        Me.cmnSpeichern.Image = My.Resources.Resources.icon_save
        Me.cmnSpeichern.Name = "cmnSpeichern"
        Me.cmnSpeichern.Size = New System.Drawing.Size(246, 22)
        Me.cmnSpeichern.Text = "Speichern"
        '
        'cmnClose
        '
        Me.cmnClose.Image = CType(resources.GetObject("cmnClose.Image"), System.Drawing.Image)
        Me.cmnClose.Name = "cmnClose"
        Me.cmnClose.Size = New System.Drawing.Size(246, 22)
        Me.cmnClose.Text = "Schließen"
        '
        'cmnAlleSchliessen
        '
        Me.cmnAlleSchliessen.Image = CType(resources.GetObject("cmnAlleSchliessen.Image"), System.Drawing.Image)
        Me.cmnAlleSchliessen.Name = "cmnAlleSchliessen"
        Me.cmnAlleSchliessen.Size = New System.Drawing.Size(246, 22)
        Me.cmnAlleSchliessen.Text = "Alle Schließen (Außer Tab ""SQL"")"
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.tbsql)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(753, 121)
        Me.TabPage3.TabIndex = 0
        Me.TabPage3.Text = "SQL"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'tbsql
        '
        Me.tbsql.AutoCompleteBracketsList = New Char() {Global.Microsoft.VisualBasic.ChrW(40), Global.Microsoft.VisualBasic.ChrW(41), Global.Microsoft.VisualBasic.ChrW(123), Global.Microsoft.VisualBasic.ChrW(125), Global.Microsoft.VisualBasic.ChrW(91), Global.Microsoft.VisualBasic.ChrW(93), Global.Microsoft.VisualBasic.ChrW(34), Global.Microsoft.VisualBasic.ChrW(34), Global.Microsoft.VisualBasic.ChrW(39), Global.Microsoft.VisualBasic.ChrW(39)}
        Me.tbsql.AutoIndentCharsPatterns = ""
        Me.tbsql.AutoScrollMinSize = New System.Drawing.Size(27, 14)
        Me.tbsql.BackBrush = Nothing
        Me.tbsql.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tbsql.CharHeight = 14
        Me.tbsql.CharWidth = 8
        Me.tbsql.CommentPrefix = "--"
        Me.tbsql.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tbsql.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tbsql.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbsql.IsReplaceMode = False
        Me.tbsql.Language = FastColoredTextBoxNS.Language.SQL
        Me.tbsql.LeftBracket = Global.Microsoft.VisualBasic.ChrW(40)
        Me.tbsql.Location = New System.Drawing.Point(3, 3)
        Me.tbsql.Name = "tbsql"
        Me.tbsql.Paddings = New System.Windows.Forms.Padding(0)
        Me.tbsql.RightBracket = Global.Microsoft.VisualBasic.ChrW(41)
        Me.tbsql.SelectionColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.tbsql.ServiceColors = CType(resources.GetObject("tbsql.ServiceColors"), FastColoredTextBoxNS.ServiceColors)
        Me.tbsql.Size = New System.Drawing.Size(747, 115)
        Me.tbsql.TabIndex = 49
        Me.tbsql.Zoom = 100
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdVerwaltung)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdSave)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdAusfuehren)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdKommentarEntfernen)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdKommentar)
        Me.FlowLayoutPanel1.Controls.Add(Me.Button1)
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(125, 15)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(642, 30)
        Me.FlowLayoutPanel1.TabIndex = 51
        '
        'cmdVerwaltung
        '
        Me.cmdVerwaltung.ContextMenuStrip = Me.cmsVerwaltung
        Me.cmdVerwaltung.Location = New System.Drawing.Point(564, 3)
        Me.cmdVerwaltung.Name = "cmdVerwaltung"
        Me.cmdVerwaltung.Size = New System.Drawing.Size(75, 23)
        Me.cmdVerwaltung.TabIndex = 43
        Me.cmdVerwaltung.Text = "Verwaltung"
        Me.cmdVerwaltung.UseVisualStyleBackColor = True
        '
        'cmsVerwaltung
        '
        Me.cmsVerwaltung.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnSchriftart, Me.cmnuBerechtigung, Me.cmnuImportSQL})
        Me.cmsVerwaltung.Name = "cmsVerwaltung"
        Me.cmsVerwaltung.Size = New System.Drawing.Size(218, 70)
        '
        'cmnSchriftart
        '
        Me.cmnSchriftart.Name = "cmnSchriftart"
        Me.cmnSchriftart.Size = New System.Drawing.Size(217, 22)
        Me.cmnSchriftart.Text = "Schriftart ändern"
        '
        'cmnuBerechtigung
        '
        Me.cmnuBerechtigung.Name = "cmnuBerechtigung"
        Me.cmnuBerechtigung.Size = New System.Drawing.Size(217, 22)
        Me.cmnuBerechtigung.Text = "Berechtigungen bearbeiten"
        '
        'cmnuImportSQL
        '
        Me.cmnuImportSQL.Name = "cmnuImportSQL"
        Me.cmnuImportSQL.Size = New System.Drawing.Size(217, 22)
        Me.cmnuImportSQL.Text = "Import SQL (txt File)"
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Image = My.Resources.Resources.icon_save
        Me.cmdSave.Location = New System.Drawing.Point(523, 3)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(35, 23)
        Me.cmdSave.TabIndex = 25
        Me.cmdSave.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToolTip1.SetToolTip(Me.cmdSave, "Alle Änderungen speichern")
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmdAusfuehren
        '
        Me.cmdAusfuehren.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAusfuehren.Image = My.Resources.Resources.icon_event
        Me.cmdAusfuehren.Location = New System.Drawing.Point(482, 3)
        Me.cmdAusfuehren.Name = "cmdAusfuehren"
        Me.cmdAusfuehren.Size = New System.Drawing.Size(35, 23)
        Me.cmdAusfuehren.TabIndex = 11
        Me.cmdAusfuehren.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdAusfuehren.UseVisualStyleBackColor = True
        '
        'cmdKommentarEntfernen
        '
        Me.cmdKommentarEntfernen.Image = CType(resources.GetObject("cmdKommentarEntfernen.Image"), System.Drawing.Image)
        Me.cmdKommentarEntfernen.Location = New System.Drawing.Point(446, 3)
        Me.cmdKommentarEntfernen.Name = "cmdKommentarEntfernen"
        Me.cmdKommentarEntfernen.Size = New System.Drawing.Size(30, 23)
        Me.cmdKommentarEntfernen.TabIndex = 42
        Me.cmdKommentarEntfernen.UseVisualStyleBackColor = True
        '
        'cmdKommentar
        '
        Me.cmdKommentar.Image = CType(resources.GetObject("cmdKommentar.Image"), System.Drawing.Image)
        Me.cmdKommentar.Location = New System.Drawing.Point(410, 3)
        Me.cmdKommentar.Name = "cmdKommentar"
        Me.cmdKommentar.Size = New System.Drawing.Size(30, 23)
        Me.cmdKommentar.TabIndex = 41
        Me.cmdKommentar.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(329, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 44
        Me.Button1.Text = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'radExecutes
        '
        Me.radExecutes.AutoSize = True
        Me.radExecutes.Location = New System.Drawing.Point(8, 45)
        Me.radExecutes.Name = "radExecutes"
        Me.radExecutes.Size = New System.Drawing.Size(233, 17)
        Me.radExecutes.TabIndex = 48
        Me.radExecutes.TabStop = True
        Me.radExecutes.Text = "Ausführbare SQLs (Insert, Update, Delete,..)"
        Me.radExecutes.UseVisualStyleBackColor = True
        '
        'radSelect
        '
        Me.radSelect.AutoSize = True
        Me.radSelect.Checked = True
        Me.radSelect.Location = New System.Drawing.Point(8, 22)
        Me.radSelect.Name = "radSelect"
        Me.radSelect.Size = New System.Drawing.Size(111, 17)
        Me.radSelect.TabIndex = 47
        Me.radSelect.TabStop = True
        Me.radSelect.Text = "Select Statements"
        Me.radSelect.UseVisualStyleBackColor = True
        '
        'table2Clipboard
        '
        Me.table2Clipboard.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.table2Clipboard.Image = CType(resources.GetObject("table2Clipboard.Image"), System.Drawing.Image)
        Me.table2Clipboard.Location = New System.Drawing.Point(704, 2)
        Me.table2Clipboard.Name = "table2Clipboard"
        Me.table2Clipboard.Size = New System.Drawing.Size(61, 23)
        Me.table2Clipboard.TabIndex = 49
        Me.table2Clipboard.UseVisualStyleBackColor = True
        '
        'TabControl2
        '
        Me.TabControl2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TabControl2.Controls.Add(Me.tabErgebnis)
        Me.TabControl2.Controls.Add(Me.tabMeldung)
        Me.TabControl2.Location = New System.Drawing.Point(5, 34)
        Me.TabControl2.Name = "TabControl2"
        Me.TabControl2.SelectedIndex = 0
        Me.TabControl2.Size = New System.Drawing.Size(767, 190)
        Me.TabControl2.TabIndex = 48
        '
        'tabErgebnis
        '
        Me.tabErgebnis.Controls.Add(Me.dgStamm)
        Me.tabErgebnis.Location = New System.Drawing.Point(4, 22)
        Me.tabErgebnis.Name = "tabErgebnis"
        Me.tabErgebnis.Padding = New System.Windows.Forms.Padding(3)
        Me.tabErgebnis.Size = New System.Drawing.Size(759, 164)
        Me.tabErgebnis.TabIndex = 0
        Me.tabErgebnis.Text = "Ergebnisse"
        Me.tabErgebnis.UseVisualStyleBackColor = True
        '
        'dgStamm
        '
        Me.dgStamm.AllowUserToAddRows = False
        Me.dgStamm.AllowUserToDeleteRows = False
        Me.dgStamm.AllowUserToResizeRows = False
        Me.dgStamm.BackgroundColor = System.Drawing.Color.White
        Me.dgStamm.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgStamm.CellBorderStyle = System.Windows.Forms.DataGridViewCellBorderStyle.SingleHorizontal
        Me.dgStamm.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        Me.dgStamm.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Arial", 9.0!)
        DataGridViewCellStyle1.ForeColor = TORTERIO.TORTERIO_Theming.Theming.CurrentTheme.TextColor
        DataGridViewCellStyle1.SelectionBackColor = TORTERIO.TORTERIO_Theming.Theming.CurrentTheme.AccentColor
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.Color.White
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgStamm.DefaultCellStyle = DataGridViewCellStyle1
        Me.dgStamm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgStamm.EnableHeadersVisualStyles = False
        Me.dgStamm.Font = New System.Drawing.Font("Arial", 9.0!)
        Me.dgStamm.GridColor = System.Drawing.Color.White
        Me.dgStamm.Location = New System.Drawing.Point(3, 3)
        Me.dgStamm.Margin = New System.Windows.Forms.Padding(6, 0, 6, 0)
        Me.dgStamm.MultiSelect = False
        Me.dgStamm.Name = "dgStamm"
        Me.dgStamm.RowHeadersVisible = False
        Me.dgStamm.RowHeadersWidth = 25
        Me.dgStamm.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dgStamm.ShowEditingIcon = False
        Me.dgStamm.Size = New System.Drawing.Size(753, 158)
        Me.dgStamm.TabIndex = 6
        '
        'tabMeldung
        '
        Me.tabMeldung.Controls.Add(Me.tbMeldungen)
        Me.tabMeldung.Location = New System.Drawing.Point(4, 22)
        Me.tabMeldung.Name = "tabMeldung"
        Me.tabMeldung.Padding = New System.Windows.Forms.Padding(3)
        Me.tabMeldung.Size = New System.Drawing.Size(759, 143)
        Me.tabMeldung.TabIndex = 1
        Me.tabMeldung.Text = "Meldungen"
        Me.tabMeldung.UseVisualStyleBackColor = True
        '
        'tbMeldungen
        '
        Me.tbMeldungen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbMeldungen.Location = New System.Drawing.Point(3, 3)
        Me.tbMeldungen.Multiline = True
        Me.tbMeldungen.Name = "tbMeldungen"
        Me.tbMeldungen.Size = New System.Drawing.Size(753, 137)
        Me.tbMeldungen.TabIndex = 0
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = TORTERIO.TORTERIO_Theming.Theming.CurrentTheme.AccentColor
        Me.Panel2.Location = New System.Drawing.Point(5, 25)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(762, 3)
        Me.Panel2.TabIndex = 46
        '
        'lbErgebnis
        '
        Me.lbErgebnis.AutoSize = True
        Me.lbErgebnis.Location = New System.Drawing.Point(2, 9)
        Me.lbErgebnis.Name = "lbErgebnis"
        Me.lbErgebnis.Size = New System.Drawing.Size(56, 13)
        Me.lbErgebnis.TabIndex = 47
        Me.lbErgebnis.Text = "lbErgebnis"
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.cmdFolderAuswahl)
        Me.GroupBox2.Controls.Add(Me.tbFolderAusgabe)
        Me.GroupBox2.Location = New System.Drawing.Point(7, 459)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(431, 79)
        Me.GroupBox2.TabIndex = 36
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Ausgabeordner"
        '
        'cmdFolderAuswahl
        '
        Me.cmdFolderAuswahl.Location = New System.Drawing.Point(384, 19)
        Me.cmdFolderAuswahl.Name = "cmdFolderAuswahl"
        Me.cmdFolderAuswahl.Size = New System.Drawing.Size(32, 23)
        Me.cmdFolderAuswahl.TabIndex = 35
        Me.cmdFolderAuswahl.Text = "..."
        Me.cmdFolderAuswahl.UseVisualStyleBackColor = True
        '
        'tbFolderAusgabe
        '
        Me.tbFolderAusgabe.BackColor = System.Drawing.SystemColors.Window
        Me.tbFolderAusgabe.Location = New System.Drawing.Point(6, 19)
        Me.tbFolderAusgabe.Name = "tbFolderAusgabe"
        Me.tbFolderAusgabe.ReadOnly = True
        Me.tbFolderAusgabe.Size = New System.Drawing.Size(372, 20)
        Me.tbFolderAusgabe.TabIndex = 34
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.cmdSQL)
        Me.GroupBox1.Controls.Add(Me.cmdHTML)
        Me.GroupBox1.Controls.Add(Me.cmdExportPDF)
        Me.GroupBox1.Controls.Add(Me.cmdXML)
        Me.GroupBox1.Controls.Add(Me.cmdExportXLS)
        Me.GroupBox1.Controls.Add(Me.cmdRTF)
        Me.GroupBox1.Controls.Add(Me.cmdCSV)
        Me.GroupBox1.Location = New System.Drawing.Point(693, 459)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(335, 79)
        Me.GroupBox1.TabIndex = 35
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Exporttypen"
        '
        'cmdSQL
        '
        Me.cmdSQL.Image = CType(resources.GetObject("cmdSQL.Image"), System.Drawing.Image)
        Me.cmdSQL.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdSQL.Location = New System.Drawing.Point(133, 50)
        Me.cmdSQL.Name = "cmdSQL"
        Me.cmdSQL.Size = New System.Drawing.Size(61, 24)
        Me.cmdSQL.TabIndex = 34
        Me.cmdSQL.Text = "SQL"
        Me.cmdSQL.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdSQL.UseVisualStyleBackColor = True
        '
        'cmdHTML
        '
        Me.cmdHTML.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHTML.Image = CType(resources.GetObject("cmdHTML.Image"), System.Drawing.Image)
        Me.cmdHTML.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdHTML.Location = New System.Drawing.Point(267, 50)
        Me.cmdHTML.Name = "cmdHTML"
        Me.cmdHTML.Size = New System.Drawing.Size(61, 24)
        Me.cmdHTML.TabIndex = 31
        Me.cmdHTML.Text = "HTML"
        Me.cmdHTML.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdHTML.UseVisualStyleBackColor = True
        '
        'cmdExportPDF
        '
        Me.cmdExportPDF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExportPDF.Image = CType(resources.GetObject("cmdExportPDF.Image"), System.Drawing.Image)
        Me.cmdExportPDF.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdExportPDF.Location = New System.Drawing.Point(200, 22)
        Me.cmdExportPDF.Name = "cmdExportPDF"
        Me.cmdExportPDF.Size = New System.Drawing.Size(61, 24)
        Me.cmdExportPDF.TabIndex = 28
        Me.cmdExportPDF.Text = "PDF"
        Me.cmdExportPDF.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdExportPDF.UseVisualStyleBackColor = True
        '
        'cmdXML
        '
        Me.cmdXML.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdXML.Image = CType(resources.GetObject("cmdXML.Image"), System.Drawing.Image)
        Me.cmdXML.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdXML.Location = New System.Drawing.Point(66, 22)
        Me.cmdXML.Name = "cmdXML"
        Me.cmdXML.Size = New System.Drawing.Size(61, 24)
        Me.cmdXML.TabIndex = 33
        Me.cmdXML.Text = "XML"
        Me.cmdXML.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdXML.UseVisualStyleBackColor = True
        '
        'cmdExportXLS
        '
        Me.cmdExportXLS.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdExportXLS.Image = CType(resources.GetObject("cmdExportXLS.Image"), System.Drawing.Image)
        Me.cmdExportXLS.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdExportXLS.Location = New System.Drawing.Point(267, 22)
        Me.cmdExportXLS.Name = "cmdExportXLS"
        Me.cmdExportXLS.Size = New System.Drawing.Size(61, 24)
        Me.cmdExportXLS.TabIndex = 29
        Me.cmdExportXLS.Text = "Excel"
        Me.cmdExportXLS.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdExportXLS.UseVisualStyleBackColor = True
        '
        'cmdRTF
        '
        Me.cmdRTF.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdRTF.Image = CType(resources.GetObject("cmdRTF.Image"), System.Drawing.Image)
        Me.cmdRTF.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdRTF.Location = New System.Drawing.Point(200, 50)
        Me.cmdRTF.Name = "cmdRTF"
        Me.cmdRTF.Size = New System.Drawing.Size(61, 24)
        Me.cmdRTF.TabIndex = 32
        Me.cmdRTF.Text = "RTF"
        Me.cmdRTF.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdRTF.UseVisualStyleBackColor = True
        '
        'cmdCSV
        '
        Me.cmdCSV.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCSV.Image = CType(resources.GetObject("cmdCSV.Image"), System.Drawing.Image)
        Me.cmdCSV.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.cmdCSV.Location = New System.Drawing.Point(133, 22)
        Me.cmdCSV.Name = "cmdCSV"
        Me.cmdCSV.Size = New System.Drawing.Size(61, 24)
        Me.cmdCSV.TabIndex = 30
        Me.cmdCSV.Text = "CSV"
        Me.cmdCSV.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.cmdCSV.UseVisualStyleBackColor = True
        '
        'Standard
        '
        Me.Standard.Location = New System.Drawing.Point(4, 22)
        Me.Standard.Name = "Standard"
        Me.Standard.Padding = New System.Windows.Forms.Padding(3)
        Me.Standard.Size = New System.Drawing.Size(1034, 504)
        Me.Standard.TabIndex = 0
        Me.Standard.Text = "Standard Im-Export"
        Me.Standard.UseVisualStyleBackColor = True
        '
        'cmsExport
        '
        Me.cmsExport.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.add_kat, Me.add_sql, Me.delKat})
        Me.cmsExport.Name = "ContextMenuStrip1"
        Me.cmsExport.Size = New System.Drawing.Size(219, 70)
        '
        'add_kat
        '
        Me.add_kat.Name = "add_kat"
        Me.add_kat.Size = New System.Drawing.Size(218, 22)
        Me.add_kat.Text = "Neue Kategorie hinzufügen"
        '
        'add_sql
        '
        Me.add_sql.Name = "add_sql"
        Me.add_sql.Size = New System.Drawing.Size(218, 22)
        Me.add_sql.Text = "Neues SQL hinzufügen"
        '
        'delKat
        '
        Me.delKat.Name = "delKat"
        Me.delKat.Size = New System.Drawing.Size(218, 22)
        Me.delKat.Text = "Kategorie löschen"
        '
        'cmsDelete
        '
        Me.cmsDelete.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmsSqlDel})
        Me.cmsDelete.Name = "cmsDelete"
        Me.cmsDelete.Size = New System.Drawing.Size(143, 26)
        '
        'cmsSqlDel
        '
        Me.cmsSqlDel.Name = "cmsSqlDel"
        Me.cmsSqlDel.Size = New System.Drawing.Size(142, 22)
        Me.cmsSqlDel.Text = "SQL Löschen"
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "ObjektTYP"
        Me.DataGridViewTextBoxColumn1.HeaderText = "Objekttyp"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.Width = 150
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "Wirtschaftskoerper"
        Me.DataGridViewTextBoxColumn2.HeaderText = "Wirtschaftseinheit"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn2.Width = 290
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.DataPropertyName = "Objekt_ID"
        DataGridViewCellStyle2.NullValue = "**ND**"
        Me.DataGridViewTextBoxColumn3.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridViewTextBoxColumn3.HeaderText = "Objekt-ID"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn3.Width = 70
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.DataPropertyName = "OBJBEZ"
        DataGridViewCellStyle3.NullValue = "**ND**"
        Me.DataGridViewTextBoxColumn4.DefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridViewTextBoxColumn4.HeaderText = "Obj. Bezeichnung"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.Width = 140
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.DataPropertyName = "ADR"
        Me.DataGridViewTextBoxColumn5.HeaderText = "Adresse"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridViewTextBoxColumn5.Width = 180
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DataGridViewTextBoxColumn6.HeaderText = ""
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.DataPropertyName = "auto_ID"
        Me.DataGridViewTextBoxColumn7.HeaderText = ""
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.Visible = False
        '
        'DatenExportMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.Controls.Add(Me.panTop)
        Me.Controls.Add(Me.panMain)
        Me.Name = "DatenExportMain"
        Me.Size = New System.Drawing.Size(1051, 645)
        Me.panMain.ResumeLayout(False)
        Me.panExport.ResumeLayout(False)
        Me.TabExport.ResumeLayout(False)
        Me.Export.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.cmsTabellen.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        Me.TabSQL.ResumeLayout(False)
        Me.cmsClose.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        CType(Me.tbsql, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.cmsVerwaltung.ResumeLayout(False)
        Me.TabControl2.ResumeLayout(False)
        Me.tabErgebnis.ResumeLayout(False)
        CType(Me.dgStamm, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabMeldung.ResumeLayout(False)
        Me.tabMeldung.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.cmsExport.ResumeLayout(False)
        Me.cmsDelete.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents panTop As System.Windows.Forms.Panel
    Friend WithEvents panMain As System.Windows.Forms.Panel
    Friend WithEvents cmsExport As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents add_sql As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents panExport As System.Windows.Forms.Panel
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TabExport As System.Windows.Forms.TabControl
    Friend WithEvents Standard As System.Windows.Forms.TabPage
    Friend WithEvents Export As System.Windows.Forms.TabPage
    Friend WithEvents cmdExportPDF As System.Windows.Forms.Button
    Friend WithEvents cmdExportXLS As System.Windows.Forms.Button
    Friend WithEvents cmdCSV As System.Windows.Forms.Button
    Friend WithEvents cmdXML As System.Windows.Forms.Button
    Friend WithEvents cmdRTF As System.Windows.Forms.Button
    Friend WithEvents cmdHTML As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdFolderAuswahl As System.Windows.Forms.Button
    Friend WithEvents tbFolderAusgabe As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents cmdSQL As System.Windows.Forms.Button
    Friend WithEvents ImageListTrv As System.Windows.Forms.ImageList
    Friend WithEvents add_kat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsDelete As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmsSqlDel As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents delKat As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents FlowLayoutPanel1 As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmdAusfuehren As System.Windows.Forms.Button
    Friend WithEvents cmdKommentarEntfernen As System.Windows.Forms.Button
    Friend WithEvents cmdKommentar As System.Windows.Forms.Button
    Friend WithEvents tbsql As FastColoredTextBoxNS.FastColoredTextBox
    Friend WithEvents radExecutes As System.Windows.Forms.RadioButton
    Friend WithEvents radSelect As System.Windows.Forms.RadioButton
    Friend WithEvents table2Clipboard As System.Windows.Forms.Button
    Friend WithEvents TabControl2 As System.Windows.Forms.TabControl
    Friend WithEvents tabErgebnis As System.Windows.Forms.TabPage
    Friend WithEvents tabMeldung As System.Windows.Forms.TabPage
    Friend WithEvents tbMeldungen As System.Windows.Forms.TextBox
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents lbErgebnis As System.Windows.Forms.Label
    Friend WithEvents cmsTabellen As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnAlleAnzeigen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnu100Anzeigen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dgStamm As TORTERIO.TORTERIO_DataGridView
    Friend WithEvents TabSQL As System.Windows.Forms.TabControl
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents cmdVerwaltung As System.Windows.Forms.Button
    Friend WithEvents cmsVerwaltung As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnSchriftart As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuBerechtigung As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuImportSQL As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmsClose As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmnClose As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnSpeichern As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents cmnAlleSchliessen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuAlterStatement As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents hlp As TORTERIO.BLL.TORTERIOHelpProvider
    Friend WithEvents trv1 As TORTERIO.TORTERIO_TreeView
    Friend WithEvents trv_tabellen As TORTERIO.TORTERIO_TreeView

End Class
