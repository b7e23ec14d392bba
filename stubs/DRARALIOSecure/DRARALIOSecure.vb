' Stand-in for the host's sign-in and security policies (DRARALIOSecure): the signed-in user and
' the policies are read from the active project file, e.g.
'   <User ID="2" />
'   <SecPolicy Name="DatenExport" GroupLevel="500" AllowWrite="False" />
' A policy that the file does not name gives no right (GroupLevel 1000, AllowWrite False).
Imports TORTERIO.XMLStructure

Namespace DRARALIOSecure

    Public Class DRARALIOSecurityProvider

        Public Shared ReadOnly Property CurrentUser As DRARALIOUser
            Get
                Return New DRARALIOUser(CInt(XMLProject.ActiveProject.Document.Root.Element("User").@ID))
            End Get
        End Property

        Public Shared Function GetInheritedSecPolicy(name As String) As DRARALIOSecurityPolicy
            Dim el = XMLProject.ActiveProject.Document.Root.Elements("SecPolicy").FirstOrDefault(Function(p) p.@Name = name)
            If el Is Nothing Then Return New DRARALIOSecurityPolicy(1000, False)
            Return New DRARALIOSecurityPolicy(CInt(el.@GroupLevel), CBool(el.@AllowWrite))
        End Function
    End Class

    Public Class DRARALIOUser
        Public ReadOnly Property ID As Integer
        Public Sub New(id As Integer)
            Me.ID = id
        End Sub
    End Class

    Public Class DRARALIOSecurityPolicy
        Public ReadOnly Property GroupLevel As Integer
        Public ReadOnly Property AllowWrite As Boolean
        Public Sub New(groupLevel As Integer, allowWrite As Boolean)
            Me.GroupLevel = groupLevel
            Me.AllowWrite = allowWrite
        End Sub
    End Class

End Namespace
