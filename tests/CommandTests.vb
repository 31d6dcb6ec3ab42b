Imports System.IO
Imports Autodesk.AutoCAD.ApplicationServices
Imports EduFinderCommands
Imports Xunit

''' <summary>
''' Calls the three commands in-process on the host that HostTest prepares, with User answering
''' whatever window or message box opens.
''' </summary>
Public Class CommandTests
    Inherits HostTest

    <Fact>
    Sub EduFinderConsoleWritesTheDrawingNameAndItsSuffix()
        Core.Application.SetSystemVariable("ACADVER", "25.1") ' the highest version the commands run on
        ' Only the drawing carrying IsEmr=True gets the EDU suffix; the plain one, without that
        ' line, gets STD.
        Dim edu As String = Drawing("edu.dwg", "IsEmr=True")
        Dim plain As String = Drawing("plain.dwg")
        Using user As New User()
            Open(edu)
            md_Commands.EduFinder_Console()
            ' ConsoleFile is replaced on each run rather than appended to, so after the second run
            ' it holds only the plain drawing's line.
            Assert.Equal(edu & ";EDU", File.ReadAllText(ConsoleFile))

            Open(plain)
            md_Commands.EduFinder_Console()
            Assert.Equal(plain & ";STD", File.ReadAllText(ConsoleFile))
        End Using
    End Sub

    <Theory>
    <InlineData("25.2")>
    <InlineData(Nothing)>
    <InlineData("R25.0")>
    Sub EachCommandRefusesAnUnsupportedOrUnreadableVersion(version As String)
        Core.Application.SetSystemVariable("ACADVER", version)
        ' Deleting ConsoleFile first lets the check after the Using block prove that the console
        ' command wrote nothing.
        File.Delete(ConsoleFile)
        Using user As New User()
            md_Commands.EduFinder_Console()
            md_Commands.EduFinder()
            md_Commands.EduFinderCmd()
            Assert.Equal(Enumerable.Repeat("EduFinder does not support this version of the CAD program.", 3), user.Seen)
        End Using
        Assert.False(File.Exists(ConsoleFile))
        ' The refusal prompts for nothing, so the command line stays empty.
        Assert.Equal(String.Empty, CommandLine.ToString())
    End Sub

    <Fact>
    Sub DashEduFinderAsksForTheListAndFolderThenDoesTheWholeJob()
        Drawing("sub/edu.dwg", "IsEmr=True")
        ' The two lines answer the list prompt and then the folder prompt, in that order.
        Console.SetIn(New StringReader(ListFile & vbLf & Folder & vbLf))
        Using user As New User(User.Leave)
            md_Commands.EduFinderCmd()
            ' The window is left alone, and Seen holds nothing besides its title, so no message
            ' box opened during the job.
            Assert.Empty(user.Seen.Except({"EduFinder"}))
        End Using
        Assert.Equal("Give path of log file: Give search folder: ", CommandLine.ToString())
        Assert.False(File.Exists(ListFile))
        ' The header plus one row for the single drawing found in the sub folder.
        Assert.Equal(2, File.ReadAllLines(DoneFile).Length)
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Sub CancellingAPromptLeavesTheWindowOpenWithNothingStarted(listGiven As Boolean)
        Drawing("edu.dwg", "IsEmr=True")
        ' With no list given, the end of input cancels the first prompt; with a list given, it
        ' cancels the second.
        Console.SetIn(New StringReader(If(listGiven, ListFile & vbLf, String.Empty)))
        Using user As New User()
            md_Commands.EduFinderCmd()
            Assert.Equal({"EduFinder"}, user.Seen)
        End Using
        ' Only the drawing is left in Folder: neither the list nor DoneDWGs.csv was created.
        Assert.Equal({Path.Combine(Folder, "edu.dwg")}, Directory.GetFiles(Folder))
    End Sub

End Class
