Imports System.IO
Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices
Imports EduFinderCommands
Imports Xunit

Public Class LoadingTests
    Inherits HostTest

    <Fact>
    Sub TheHostLoadsThePluginAndRunsItsCommands()
        Dim edu As String = Drawing("edu.dwg", "IsEmr=True")
        ' Starts the host executable under mono as a separate process with the drawing as its
        ' argument, so loading, Initialize and command lookup happen as at a real start.
        Dim start As New ProcessStartInfo("mono", $"""{Path.Combine(PluginFolder, "AutoCAD.exe")}"" ""{edu}""") With {
            .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        Using host As Process = Process.Start(start)
            host.StandardInput.WriteLine("EduFinderConsole")
            ' Closing standard input ends the host's command loop after the single command.
            host.StandardInput.Close()
            If Not host.WaitForExit(60000) Then host.Kill()
            ' Initialize writes the licence message before the first Command: prompt, hence the
            ' check on how the output starts.
            Assert.StartsWith("EduFinder licence loaded." & Environment.NewLine, host.StandardOutput.ReadToEnd())
        End Using
        Assert.Equal(edu & ";EDU", File.ReadAllText(ConsoleFile))
    End Sub

    <Fact>
    Sub InitializeWritesTheLicenceMessageOnlyWithADrawingOpenAndResolvesSharedDlls()
        ' With no active document, Initialize has nowhere to write and stays silent.
        Core.Application.DocumentManager.MdiActiveDocument = Nothing
        Call New StartUp_Class_0().Initialize()
        Assert.Equal(String.Empty, CommandLine.ToString())

        Open(Drawing("a.dwg"))
        Call New StartUp_Class_0().Initialize()
        Assert.Equal("EduFinder licence loaded." & Environment.NewLine, CommandLine.ToString())

        ' Probing looks for this culture in a subfolder; only the handler Patch adds finds the DLL.
        Dim licensing As Assembly = Assembly.Load("FENROTOR_World, Culture=fr")
        ' The handler finds the DLL by its simple name in the plug-in's folder, whatever culture
        ' was asked for.
        Assert.Equal(Path.Combine(PluginFolder, "FENROTOR_World.dll"), licensing.Location)
    End Sub

End Class
