' Test environment: the SQL Server stand-in on a free loopback port with a fresh database, a
' project file per user, the plug-in created as the host creates it, and helpers that drive its
' handlers and answer the modal boxes it opens.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports TORTERIO.XMLStructure
Imports Xunit

<CollectionDefinition("PlugIn")>
Public Class PlugInSammlung
    Implements ICollectionFixture(Of Umgebung)
End Class

Public Class Umgebung
    Implements IDisposable

    Public Shared ReadOnly AdminRechte As String() = {"DatenExport:100:True", "DatenExportSelect:100:True", "DatenExportExecuteSQL:100:True"}
    Public Shared ReadOnly BenutzerRechte As String() = {"DatenExport:500:False", "DatenExportSelect:500:True"}

    Private ReadOnly m_Ordner As String = Path.Combine(Path.GetTempPath(), "DatenExportTest" & Guid.NewGuid().ToString("N"))
    Private ReadOnly m_Server As Process
    Private ReadOnly m_Port As Integer
    Private m_Fenster As Form

    Public Sub New()
        Directory.CreateDirectory(m_Ordner)
        Dim frei As New TcpListener(IPAddress.Loopback, 0)
        frei.Start()
        m_Port = CType(frei.LocalEndpoint, IPEndPoint).Port
        frei.Stop()
        Dim bin = AppDomain.CurrentDomain.BaseDirectory
        Dim args = String.Join(" ", {Path.Combine(bin, "SqlServer.exe"), m_Port.ToString(), Path.Combine(m_Ordner, "test.db"), Path.Combine(bin, "DatenExport.sql"), Path.Combine(bin, "Host.sql")}.Select(Function(a) """" & a & """"))
        m_Server = Process.Start(New ProcessStartInfo("mono", args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Do
            Dim zeile = m_Server.StandardOutput.ReadLine()
            If zeile Is Nothing Then Throw New InvalidOperationException("Der SQL-Server-Ersatz ist nicht gestartet.")
            If zeile.StartsWith("ready") Then Exit Do
        Loop
        Anmelden(1, AdminRechte)
    End Sub

    Public Function Ordner() As String
        Return m_Ordner
    End Function

    ''' <summary>Writes a project file for the user with these policies ("Name:GroupLevel:AllowWrite") and opens it, as the host does.</summary>
    Public Sub Anmelden(userId As Integer, policies As String())
        Dim doc = <Project>
                      <DataSource Name="DRARALIO_SQLServer" ConnectionString=<%= "Data Source=127.0.0.1," & m_Port & ";Initial Catalog=DatenExport;User ID=sa;Password=sa;Encrypt=False" %>/>
                      <User ID=<%= userId %>/>
                      <%= From p In policies Let t = p.Split(":"c) Select <SecPolicy Name=<%= t(0) %> GroupLevel=<%= t(1) %> AllowWrite=<%= t(2) %>/> %>
                  </Project>
        Dim datei = Path.Combine(m_Ordner, "Projekt.xml")
        doc.Save(datei)
        XMLProject.Open(datei)
    End Sub

    Public Function Ds() As TORTERIODataSource
        Return XMLProject.ActiveProject.GetDataSource("DRARALIO_SQLServer")
    End Function

    ''' <summary>Creates the plug-in as the host does (docked in a window that is shown) for the signed-in user.</summary>
    Public Function Starte() As GarlaRen.DatenExportMain
        m_Fenster?.Dispose()
        Dim plugIn As New GarlaRen.DatenExportMain With {.Dock = DockStyle.Fill}
        m_Fenster = New Form With {.ClientSize = New Size(1051, 645)}
        m_Fenster.Controls.Add(plugIn)
        m_Fenster.Show()
        Application.DoEvents()
        Return plugIn
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        m_Fenster?.Dispose()
        If Not m_Server.HasExited Then m_Server.Kill()
        Directory.Delete(m_Ordner, True)
    End Sub
End Class

Public Module Werkzeug

    Private Const Alle As BindingFlags = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance

    ''' <summary>A control of the designer (Friend WithEvents) or a private field by its name.</summary>
    Public Function Ctl(Of T)(obj As Object, name As String) As T
        Dim p = obj.GetType().GetProperty(name, Alle)
        Return CType(If(p IsNot Nothing, p.GetValue(obj), obj.GetType().GetField(name, Alle).GetValue(obj)), T)
    End Function

    ''' <summary>The common dialog (FontDialog, OpenFileDialog, ...) that a modal form shows.</summary>
    Public Function DialogVon(Of T)(f As Form) As T
        Return CType(f.GetType().GetField("owner", Alle).GetValue(f), T)
    End Function

    ''' <summary>Calls a private method, e.g. an event handler.</summary>
    Public Function Rufe(obj As Object, methode As String, ParamArray args As Object()) As Object
        Return obj.GetType().GetMethod(methode, Alle).Invoke(obj, args)
    End Function

    ''' <summary>Calls a click handler as the button or menu item does.</summary>
    Public Sub Klick(obj As Object, handler As String)
        Rufe(obj, handler, obj, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Runs the action while every modal box it opens is answered: a message box is read and
    ''' answered with antwort (Yes/No questions) or OK; any other dialog goes to bedienen.
    ''' Returns the texts of the message boxes.
    ''' </summary>
    Public Function MitDialogen(aktion As Action, Optional bedienen As Action(Of Form) = Nothing, Optional antwort As DialogResult = DialogResult.Yes) As List(Of String)
        Dim texte As New List(Of String)
        Dim gesehen As New HashSet(Of Form)(Application.OpenForms.Cast(Of Form))
        Dim t As New Timer With {.Interval = 100}
        AddHandler t.Tick, Sub()
                               For Each f In Application.OpenForms.Cast(Of Form).ToList()
                                   If gesehen.Contains(f) OrElse Not f.Visible OrElse Not f.Modal Then Continue For
                                   gesehen.Add(f)
                                   Dim text = f.GetType().GetField("msgbox_text", Alle)
                                   If text IsNot Nothing Then
                                       texte.Add(CStr(text.GetValue(f)))
                                       Dim knoepfe = CType(f.GetType().GetField("msgbox_buttons", Alle).GetValue(f), MessageBoxButtons)
                                       f.DialogResult = If(knoepfe = MessageBoxButtons.YesNo, antwort, DialogResult.OK)
                                   ElseIf bedienen IsNot Nothing Then
                                       bedienen(f)
                                   Else
                                       f.DialogResult = DialogResult.Cancel
                                   End If
                               Next
                           End Sub
        t.Start()
        Try
            aktion()
        Finally
            t.Stop()
            t.Dispose()
        End Try
        Return texte
    End Function

    ''' <summary>Keeps the message loop running until the condition holds (at most 15 s).</summary>
    Public Sub WarteBis(bedingung As Func(Of Boolean))
        Dim ende = Date.Now.AddSeconds(15)
        Do Until bedingung()
            If Date.Now > ende Then Throw New TimeoutException("Bedingung nicht erfüllt")
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub
End Module
