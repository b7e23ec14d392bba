' Stand-in for the host framework's plug-in library (TORTERIO.PlugInLib): the base control of a
' plug-in, its attributes, the header bar and the host's help call.
Namespace TORTERIO.PlugInLib

    Public MustInherit Class AbstractPlugInUC
        Inherits UserControl
    End Class

    ''' <summary>Describes a plug-in to the host; the host reads the values in their order.</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public Class PlugInInfoAttribute
        Inherits Attribute
        Public ReadOnly Property Values As Object()
        Public Sub New(ParamArray values As Object())
            Me.Values = values
        End Sub
    End Class

    ''' <summary>Names the security policies a plug-in uses.</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public Class SecurityInfoAttribute
        Inherits Attribute
        Public ReadOnly Property Policies As String()
        Public Sub New(policies As String())
            Me.Policies = policies
        End Sub
    End Class

    ''' <summary>The header bar of a plug-in: its title and a help button.</summary>
    Public Class ucHeader
        Inherits UserControl

        Public Event HelpClicked As EventHandler

        Private ReadOnly m_Title As New Label With {.Dock = DockStyle.Fill, .Font = New Font("Arial", 14, FontStyle.Bold), .TextAlign = ContentAlignment.MiddleLeft}
        Private ReadOnly m_Help As New Button With {.Dock = DockStyle.Right, .Text = "?", .Width = 40, .Name = "cmdHelp"}

        Public Sub New()
            Controls.Add(m_Title)
            Controls.Add(m_Help)
            AddHandler m_Help.Click, Sub(s, e) RaiseEvent HelpClicked(Me, e)
        End Sub

        Public Property Title As String
            Get
                Return m_Title.Text
            End Get
            Set(value As String)
                m_Title.Text = value
            End Set
        End Property

        Public Property ShowReports As Boolean
    End Class

    Public Class PlugInManager
        ''' <summary>The host's help call; the stand-in has no help viewer and writes the address out.</summary>
        Public Shared Sub ShowHelp(owner As Control, helpAddress As String)
            Console.WriteLine("Hilfe: " & helpAddress)
        End Sub
    End Class

End Namespace
