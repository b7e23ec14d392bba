' Stand-in for the host framework's project file and data source (TORTERIO.XMLStructure): the
' project file is XML; a data source is found by name and runs SQL on SQL Server through
' System.Data.SqlClient.
Imports System.Data.SqlClient

Namespace TORTERIO.XMLStructure

    Public Class XMLProject

        Public Shared Property ActiveProject As XMLProject

        Public ReadOnly Property Document As XDocument

        Private Sub New(doc As XDocument)
            Document = doc
        End Sub

        ''' <summary>Opens a project file and makes it the active project, as the host does at its start.</summary>
        Public Shared Function Open(fileName As String) As XMLProject
            ActiveProject = New XMLProject(XDocument.Load(fileName))
            Return ActiveProject
        End Function

        Public Function GetDataSource(name As String) As TORTERIODataSource
            Dim el = Document.Root.Descendants("DataSource").FirstOrDefault(Function(d) String.Equals(CStr(d.@Name), name, StringComparison.OrdinalIgnoreCase))
            If el Is Nothing Then Throw New ArgumentException("Datenquelle '" & name & "' ist im Projekt nicht vorhanden.")
            Return New TORTERIODataSource(el.@Name, el.@ConnectionString)
        End Function
    End Class

    ''' <summary>A named SQL Server data source over one SqlConnection, which it hands out open.</summary>
    Public Class TORTERIODataSource

        Private ReadOnly m_Connection As SqlConnection

        Public ReadOnly Property Name As String

        Public Sub New(name As String, connectionString As String)
            Me.Name = name
            m_Connection = New SqlConnection(connectionString)
        End Sub

        Public ReadOnly Property Connection As SqlConnection
            Get
                OpenConnection()
                Return m_Connection
            End Get
        End Property

        Public Sub OpenConnection()
            If m_Connection.State <> ConnectionState.Open Then m_Connection.Open()
        End Sub

        Public Sub CloseConnection()
            m_Connection.Close()
        End Sub

        Public Function RunQuery(sql As String) As DataTable
            Return RunQuery(New SqlCommand(sql))
        End Function

        Friend Function RunQuery(cmd As SqlCommand) As DataTable
            cmd.Connection = Connection
            Dim dt As New DataTable
            Using da As New SqlDataAdapter(cmd)
                da.Fill(dt)
            End Using
            Return dt
        End Function

        Public Function ExcecuteNonQuery(sql As String) As Integer
            Return ExcecuteNonQuery(New SqlCommand(sql))
        End Function

        Friend Function ExcecuteNonQuery(cmd As SqlCommand) As Integer
            cmd.Connection = Connection
            Return cmd.ExecuteNonQuery()
        End Function

        ''' <summary>The value of the column in the first row, or Nothing when there is no row.</summary>
        Public Function GetValue(sql As String, column As String) As Object
            Dim dt = RunQuery(sql)
            If dt.Rows.Count = 0 Then Return Nothing
            Return dt.Rows(0)(column)
        End Function
    End Class

End Namespace
