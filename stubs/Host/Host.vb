' Stand-in for the host program: it opens the project file, creates the plug-in DatenExportMain
' as the host does and shows it docked in a window. Usage: Host.exe [project file]
Imports TORTERIO.XMLStructure

Module Host
    <STAThread>
    Sub Main(args As String())
        Application.EnableVisualStyles()
        XMLProject.Open(If(args.Length > 0, args(0), IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Projekt.xml")))
        Dim frm As New Form With {.Text = "DatenExport", .ClientSize = New Size(1051, 645)}
        frm.Controls.Add(New GarlaRen.DatenExportMain With {.Dock = DockStyle.Fill})
        Application.Run(frm)
    End Sub
End Module
