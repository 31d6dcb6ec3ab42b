Imports System.IO
Imports System.Text
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports EduFinderCommands
Imports Xunit

' The commands share the host and the window's shared fields, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Sets up the stand-in host as it stands when a user types a command: the plug-in loaded, ACADVER
''' 25.0, a new drawing open, the command line on CommandLine with nothing more to read, and a new
''' temporary folder for the drawings and lists a test makes.
''' </summary>
Public MustInherit Class HostTest
    Implements IDisposable

    Protected Shared ReadOnly PluginFolder As String = Path.GetDirectoryName(GetType(md_Commands).Assembly.Location)
    Protected Shared ReadOnly ConsoleFile As String = Path.Combine(PluginFolder, "EduFinderConsole.txt")
    Protected ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    Protected ReadOnly ListFile As String = Path.Combine(Folder, "list.csv")
    Protected ReadOnly DoneFile As String = Path.Combine(Folder, "DoneDWGs.csv")
    Protected ReadOnly CommandLine As New StringWriter()
    Private ReadOnly Output As TextWriter = Console.Out

    Shared Sub New()
        Call New StartUp_Class_0().Initialize()
    End Sub

    Protected Sub New()
        Directory.CreateDirectory(Folder)
        Core.Application.SetSystemVariable("ACADVER", "25.0")
        Open(Nothing)
        Console.SetIn(New StringReader(String.Empty))
        Console.SetOut(CommandLine)
    End Sub

    ''' <summary>Opens the drawing as the active document; Nothing opens a new empty one.</summary>
    Protected Shared Sub Open(drawing As String)
        Dim db As New Database(drawing Is Nothing, True)
        If drawing IsNot Nothing Then db.ReadDwgFile(drawing, FileOpenMode.OpenForReadAndReadShare, False, Nothing)
        Core.Application.DocumentManager.MdiActiveDocument = New Document(db)
    End Sub

    ''' <summary>Writes a drawing in the stand-in's format below Folder and returns its path.</summary>
    Protected Function Drawing(name As String, ParamArray lines As String()) As String
        Dim file As String = Path.Combine(Folder, name)
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        IO.File.WriteAllLines(file, {"AC1032"}.Concat(lines))
        Return file
    End Function

    ''' <summary>Writes the list file as the window writes it.</summary>
    Protected Sub WriteList(ParamArray entries As String())
        File.WriteAllLines(ListFile, entries, Encoding.Unicode)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Console.SetOut(Output)
        Directory.Delete(Folder, True)
    End Sub

End Class
