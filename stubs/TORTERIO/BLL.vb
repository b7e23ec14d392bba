' Stand-in for the host framework's business layer (TORTERIO.BLL): parameterised inserts and
' updates, table columns from the catalog, and the help provider of the designer.
Imports System.Data.SqlClient
Imports TORTERIO.XMLStructure

Namespace TORTERIO.BLL

    Public Class InsertUpateManager

        Private ReadOnly m_ds As TORTERIODataSource
        Private ReadOnly m_Table As String
        Private ReadOnly m_Data As New List(Of KeyValuePair(Of String, Object))
        Private ReadOnly m_Where As New List(Of KeyValuePair(Of String, Object))

        Public Sub New(ds As TORTERIODataSource, table As String)
            m_ds = ds
            m_Table = table
        End Sub

        Public Sub AddDataParameter(column As String, value As Object)
            m_Data.Add(New KeyValuePair(Of String, Object)(column, value))
        End Sub

        Public Sub AddWhereParameter(column As String, value As Object)
            m_Where.Add(New KeyValuePair(Of String, Object)(column, value))
        End Sub

        Public Function PerformInsert() As Integer
            Dim cmd As New SqlCommand
            Dim cols = m_Data.Select(Function(p) "[" & p.Key & "]")
            Dim vals = m_Data.Select(Function(p, i) AddParameter(cmd, "@p" & i, p.Value))
            cmd.CommandText = "INSERT INTO [" & m_Table & "] (" & String.Join(",", cols) & ") VALUES (" & String.Join(",", vals) & ")"
            Return m_ds.ExcecuteNonQuery(cmd)
        End Function

        Public Function PerformUpdate() As Integer
            Dim cmd As New SqlCommand
            Dim sets = m_Data.Select(Function(p, i) "[" & p.Key & "]=" & AddParameter(cmd, "@p" & i, p.Value))
            Dim wheres = m_Where.Select(Function(p, i) "[" & p.Key & "]=" & AddParameter(cmd, "@w" & i, p.Value))
            cmd.CommandText = "UPDATE [" & m_Table & "] SET " & String.Join(",", sets) & " WHERE " & String.Join(" AND ", wheres)
            Return m_ds.ExcecuteNonQuery(cmd)
        End Function

        Private Shared Function AddParameter(cmd As SqlCommand, name As String, value As Object) As String
            cmd.Parameters.AddWithValue(name, If(value, DBNull.Value))
            Return name
        End Function
    End Class

    Public Class FMCommon
        ''' <summary>The columns of a table in their order, one row each with column_name.</summary>
        Public Shared Function GetColumnsFromTable(ds As TORTERIODataSource, table As String) As DataTable
            Dim cmd As New SqlCommand("select c.name as column_name from sys.columns c where c.object_id = object_id(@table) order by c.column_id")
            cmd.Parameters.AddWithValue("@table", table)
            Return ds.RunQuery(cmd)
        End Function
    End Class

    Public Class TORTERIOHelpProvider
        Inherits HelpProvider
    End Class

End Namespace

Namespace TORTERIO.BLL.DRARALIO
    Public Class FReports
        Inherits Form
    End Class
End Namespace
