<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FZuweisen
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.trvSQL = New System.Windows.Forms.TreeView()
        Me.TabZuw = New System.Windows.Forms.TabControl()
        Me.tabGruppen = New System.Windows.Forms.TabPage()
        Me.dgGruppen = New System.Windows.Forms.DataGridView()
        Me.tabUser = New System.Windows.Forms.TabPage()
        Me.dgUser = New System.Windows.Forms.DataGridView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.lbSQL = New System.Windows.Forms.Label()
        Me.chkzuw = New System.Windows.Forms.CheckBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.cmdEntfernen = New System.Windows.Forms.Button()
        Me.cmdZuweisen = New System.Windows.Forms.Button()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.TabZuw.SuspendLayout()
        Me.tabGruppen.SuspendLayout()
        CType(Me.dgGruppen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tabUser.SuspendLayout()
        CType(Me.dgUser, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Panel1.Controls.Add(Me.trvSQL)
        Me.SplitContainer1.Panel2.Controls.Add(Me.TabZuw)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Panel1)
        Me.SplitContainer1.Size = New System.Drawing.Size(584, 331)
        Me.SplitContainer1.SplitterDistance = 220
        Me.SplitContainer1.TabIndex = 0
        '
        'trvSQL
        '
        Me.trvSQL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvSQL.HideSelection = False
        Me.trvSQL.Location = New System.Drawing.Point(0, 0)
        Me.trvSQL.Name = "trvSQL"
        Me.trvSQL.Size = New System.Drawing.Size(220, 331)
        Me.trvSQL.TabIndex = 0
        '
        'TabZuw
        '
        Me.TabZuw.Controls.Add(Me.tabGruppen)
        Me.TabZuw.Controls.Add(Me.tabUser)
        Me.TabZuw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabZuw.Location = New System.Drawing.Point(0, 50)
        Me.TabZuw.Name = "TabZuw"
        Me.TabZuw.SelectedIndex = 0
        Me.TabZuw.Size = New System.Drawing.Size(360, 281)
        Me.TabZuw.TabIndex = 1
        '
        'tabGruppen
        '
        Me.tabGruppen.Controls.Add(Me.dgGruppen)
        Me.tabGruppen.Name = "tabGruppen"
        Me.tabGruppen.TabIndex = 0
        Me.tabGruppen.Text = "Gruppen"
        Me.tabGruppen.UseVisualStyleBackColor = True
        '
        'dgGruppen
        '
        Me.dgGruppen.AllowUserToAddRows = False
        Me.dgGruppen.AllowUserToDeleteRows = False
        Me.dgGruppen.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgGruppen.MultiSelect = False
        Me.dgGruppen.Name = "dgGruppen"
        Me.dgGruppen.ReadOnly = True
        Me.dgGruppen.RowHeadersVisible = False
        Me.dgGruppen.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgGruppen.TabIndex = 0
        '
        'tabUser
        '
        Me.tabUser.Controls.Add(Me.dgUser)
        Me.tabUser.Name = "tabUser"
        Me.tabUser.TabIndex = 1
        Me.tabUser.Text = "Benutzer"
        Me.tabUser.UseVisualStyleBackColor = True
        '
        'dgUser
        '
        Me.dgUser.AllowUserToAddRows = False
        Me.dgUser.AllowUserToDeleteRows = False
        Me.dgUser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgUser.MultiSelect = False
        Me.dgUser.Name = "dgUser"
        Me.dgUser.ReadOnly = True
        Me.dgUser.RowHeadersVisible = False
        Me.dgUser.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgUser.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.lbSQL)
        Me.Panel1.Controls.Add(Me.chkzuw)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(360, 50)
        Me.Panel1.TabIndex = 0
        '
        'lbSQL
        '
        Me.lbSQL.AutoSize = True
        Me.lbSQL.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lbSQL.Location = New System.Drawing.Point(3, 7)
        Me.lbSQL.Name = "lbSQL"
        Me.lbSQL.TabIndex = 0
        Me.lbSQL.Text = "Bitte ein SQL-Statement auswählen"
        '
        'chkzuw
        '
        Me.chkzuw.AutoSize = True
        Me.chkzuw.Location = New System.Drawing.Point(6, 27)
        Me.chkzuw.Name = "chkzuw"
        Me.chkzuw.TabIndex = 1
        Me.chkzuw.Text = "Nur Zuweisungen anzeigen"
        Me.chkzuw.UseVisualStyleBackColor = True
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdClose)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdEntfernen)
        Me.FlowLayoutPanel1.Controls.Add(Me.cmdZuweisen)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FlowLayoutPanel1.FlowDirection = System.Windows.Forms.FlowDirection.RightToLeft
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(0, 331)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(584, 30)
        Me.FlowLayoutPanel1.TabIndex = 1
        '
        'cmdClose
        '
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(82, 23)
        Me.cmdClose.TabIndex = 2
        Me.cmdClose.Text = "Schließen"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'cmdEntfernen
        '
        Me.cmdEntfernen.Name = "cmdEntfernen"
        Me.cmdEntfernen.Size = New System.Drawing.Size(82, 23)
        Me.cmdEntfernen.TabIndex = 1
        Me.cmdEntfernen.Text = "Entfernen"
        Me.cmdEntfernen.UseVisualStyleBackColor = True
        '
        'cmdZuweisen
        '
        Me.cmdZuweisen.Name = "cmdZuweisen"
        Me.cmdZuweisen.Size = New System.Drawing.Size(82, 23)
        Me.cmdZuweisen.TabIndex = 0
        Me.cmdZuweisen.Text = "Zuweisen"
        Me.cmdZuweisen.UseVisualStyleBackColor = True
        '
        'FZuweisen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 361)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.FlowLayoutPanel1)
        Me.Name = "FZuweisen"
        Me.Text = "Berechtigungen bearbeiten"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        Me.TabZuw.ResumeLayout(False)
        Me.tabGruppen.ResumeLayout(False)
        CType(Me.dgGruppen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tabUser.ResumeLayout(False)
        CType(Me.dgUser, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents trvSQL As TreeView
    Friend WithEvents TabZuw As TabControl
    Friend WithEvents tabGruppen As TabPage
    Friend WithEvents dgGruppen As DataGridView
    Friend WithEvents tabUser As TabPage
    Friend WithEvents dgUser As DataGridView
    Friend WithEvents Panel1 As Panel
    Friend WithEvents lbSQL As Label
    Friend WithEvents chkzuw As CheckBox
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
    Friend WithEvents cmdClose As Button
    Friend WithEvents cmdEntfernen As Button
    Friend WithEvents cmdZuweisen As Button
End Class
