' Lets the user name an SQL statement and pick a category for it. The constructor fills the
' category list from the given data source. On confirmation, the name and the chosen category's
' autoid are stored in SQLName and SelKat, which the caller reads after the dialog returns OK.
Imports TORTERIO.XMLStructure
Imports TORTERIO

Public Class FAuswahlKategorie

    Private m_ds As TORTERIODataSource
    Public m_SQLName As String
    Public m_SelKat As Integer

    Public Property SQLName As String
        Get
            Return m_SQLName
        End Get
        Set(ByVal value As String)
            m_SQLName = value
        End Set
    End Property

    Public Property SelKat As Integer
        Get
            Return m_SelKat
        End Get
        Set(ByVal value As Integer)
            m_SelKat = value
        End Set
    End Property

    Public Sub New(ByVal ds As TORTERIODataSource)
        InitializeComponent()

        m_ds = ds
        Call LoadKategorie()
    End Sub

    Private Sub LoadKategorie()
        Try
            Dim dt As DataTable = DBLayer.GetAlleKategorien(m_ds)
            cmbKategorie.DisplayMember = "Kategorie"
            cmbKategorie.ValueMember = "autoid"
            ' Display and value members are set before DataSource so the binding uses them at
            ' once: the list shows Kategorie text while SelectedValue yields autoid.
            cmbKategorie.DataSource = dt
        Catch ex As Exception
            LogHandler.ShowError(GetType(FAuswahlKategorie), "Fehler beim Laden der Kategorie " & vbNewLine & ex.Message, ex)
        End Try
    End Sub

    Private Sub cmdAuswahl_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAuswahl.Click
        Try
            If tbName.Text.ToString <> String.Empty Then
                m_SQLName = tbName.Text.ToString
                ' With an empty list SelectedValue is Nothing, and CInt gives 0.
                m_SelKat = CInt(cmbKategorie.SelectedValue)
                ' On a modal dialog, setting this also closes the form.
                DialogResult = Windows.Forms.DialogResult.OK
            Else
                MsgBox("Bitte füllen Sie einen Namen für das SQL-Statement aus", MsgBoxStyle.Information)
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(FAuswahlKategorie), "Fehler bei der Auswahl" & vbNewLine & ex.Message, ex)
        End Try
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Close()
    End Sub
End Class
