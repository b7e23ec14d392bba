' Stand-in for the host framework's logging and its themed controls (namespace TORTERIO).
Namespace TORTERIO

    Public Class LogHandler
        Public Shared Sub LogError(source As Type, text As String, ex As Exception)
            Console.Error.WriteLine(source.Name & ": " & text & If(ex Is Nothing, "", " (" & ex.Message & ")"))
        End Sub

        ''' <summary>Logs the error and shows its text in a message box, as the host does.</summary>
        Public Shared Sub ShowError(source As Type, text As String, ex As Exception)
            LogError(source, text, ex)
            MessageBox.Show(text, "Fehler", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Sub
    End Class

    Public Class TORTERIO_TreeView
        Inherits TreeView
    End Class

    Public Class TORTERIO_DataGridView
        Inherits DataGridView
    End Class

End Namespace

Namespace TORTERIO.TORTERIO_Theming
    Public Class Theming
        Public Shared ReadOnly Property CurrentTheme As New Theme
    End Class

    Public Class Theme
        Public ReadOnly Property TextColor As Color = Color.Black
        Public ReadOnly Property AccentColor As Color = Color.SteelBlue
    End Class
End Namespace

Namespace TORTERIO.Utilites
    Public Class Clipboard
        Public Shared Sub SetText(text As String)
            System.Windows.Forms.Clipboard.SetText(text)
        End Sub
    End Class
End Namespace
