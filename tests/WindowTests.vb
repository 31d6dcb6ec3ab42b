Imports System.IO
Imports System.Windows.Forms
Imports EduFinderCommands
Imports Xunit

''' <summary>The EduFinder window's buttons, pressed as a user does after typing EduFinder.</summary>
Public Class WindowTests
    Inherits HostTest

    ''' <summary>
    ''' The question comes right after Add DWG Files and before the folder dialog, even when no
    ''' drawing is found later.
    ''' </summary>
    Private Const CloseQuestion As String = "Do you want to close EduFinder after job completion?"
    ''' <summary>
    ''' Written once at the top of DoneDWGs.csv, however many runs add rows below it.
    ''' </summary>
    Private Const Header As String = "DWG File;Path;Is_EDU;Last_Modified;Safety_Copy_created;Error"

    <Fact>
    Sub AddDwgFilesWithoutAListSaysSo()
        ' An empty list path makes Add DWG Files show the message instead of opening the question;
        ' Exit then closes the window.
        Using user As New User(User.Click(String.Empty, "Add DWG Files", "Exit"))
            md_Commands.EduFinder()
            Assert.Equal({"EduFinder", "No log file specified!"}, user.Seen)
        End Using
    End Sub

    <Theory>
    <InlineData(0, "No DWG files were found in this directory!")>
    <InlineData(1, "Added 1 file to the list")>
    <InlineData(3, "3 files were added to the list")>
    Sub AddDwgFilesAppendsTheDrawingsBelowTheListsFolderAndCountsThem(count As Integer, message As String)
        Drawing("notes.txt")
        ' Each drawing lies two folders down, so it is found only through recursion; notes.txt is
        ' left out by the mask.
        Dim found As String() = Enumerable.Range(1, count).Select(Function(i) Drawing($"sub{i}/deeper/{i}.dwg")).ToArray()
        WriteList("earlier.dwg")
        ' The second step answers No to the question, and the folder dialog, with no steps left,
        ' gets its OK.
        Using user As New User(User.Click(ListFile, "Add DWG Files", "Exit"), User.Click(Nothing, "No"))
            md_Commands.EduFinder()
            Assert.Equal({"EduFinder", CloseQuestion, "Browse For Folder", message}, user.Seen)
        End Using
        Dim list As String() = File.ReadAllLines(ListFile)
        Assert.Equal("earlier.dwg", list(0))
        ' Entries from before stay first and new ones are appended; the appended ones are sorted
        ' because the search order isn't fixed.
        Assert.Equal(found, list.Skip(1).OrderBy(Function(entry) entry))
    End Sub

    <Fact>
    Sub AnsweringYesToClosingGoesStraightOnToProcessing()
        Drawing("sub/edu.dwg", "IsEmr=True")
        ' Yes starts processing at once, without a further click, and no count message is shown.
        Using user As New User(User.Click(ListFile, "Add DWG Files", "Exit"), User.Click(Nothing, "Yes"))
            md_Commands.EduFinder()
            Assert.Equal({"EduFinder", CloseQuestion, "Browse For Folder"}, user.Seen)
        End Using
        Assert.False(File.Exists(ListFile))
        Assert.Equal(2, File.ReadAllLines(DoneFile).Length)
    End Sub

    <Fact>
    Sub StartConversionMovesEachEntryIntoDoneDwgsUnderOneHeader()
        Dim edu As String = Drawing("edu.dwg", "Author=Ann Lee", "IsEmr=True")
        Dim plain As String = Drawing("sub/plain.dwg", "Author=Bob")
        Dim broken As String = Path.Combine(Folder, "broken.dwg")
        File.WriteAllText(broken, "no drawing")
        Dim missing As String = Path.Combine(Folder, "missing.dwg")
        WriteList(edu, plain, broken, missing)
        ' The first run processes four entries. The list is then rewritten with edu only and run
        ' again, and the third click, with the list gone, shows the does-not-exist message.
        Using user As New User(Sub(window)
                                   User.Click(ListFile, "Start Conversion")(window)
                                   WriteList(edu)
                                   User.Click(Nothing, "Start Conversion", "Start Conversion", "Exit")(window)
                               End Sub)
            md_Commands.EduFinder()
            Assert.Equal({"EduFinder", "The file " & ListFile & " does not exist!"}, user.Seen)
        End Using
        ' Rows are semicolon-separated. The missing file gets fewer fields, and the broken one
        ' carries the host's exception text in its last field.
        Dim eduRow As String = $"edu.dwg;{Folder};True;{File.GetLastWriteTime(edu)};Ann Lee;"
        Assert.Equal({Header,
                      eduRow,
                      $"plain.dwg;{Folder}/sub;False;{File.GetLastWriteTime(plain)};Bob;",
                      $"broken.dwg;{Folder};False;{File.GetLastWriteTime(broken)};;Not a drawing file: {broken}",
                      $"missing.dwg;{Folder};;;File does not exist",
                      eduRow}, File.ReadAllLines(DoneFile))
        ' The list file is deleted once its last entry has been moved.
        Assert.False(File.Exists(ListFile))
    End Sub

    <Fact>
    Sub AListThatCannotBeWrittenStopsEachJobOnceAndLeavesTheWindowUsable()
        Drawing("sub/edu.dwg", "IsEmr=True")
        WriteList("first.dwg", "second.dwg")
        Using heldOpen As New FileStream(ListFile, FileMode.Open, FileAccess.Read, FileShare.Read),
              user As New User(User.Click(ListFile, "Add DWG Files", "Start Conversion", "Exit"), User.Click(Nothing, "No"))
            md_Commands.EduFinder()
            ' Only the part before the first colon is compared, since the messages append error
            ' details after it.
            Assert.Equal({"EduFinder", CloseQuestion, "Browse For Folder", "Error filling listbox with files",
                          "Error searching for all dwg files", "Error opening the failed files log file"},
                         user.Seen.Select(Function(seen) seen.Split(":"c)(0)))
        End Using
        ' Mono empties a list it fails to rewrite, so only the rows are checked.
        Assert.False(File.Exists(DoneFile))
    End Sub

    <Fact>
    Sub AnUnlicensedRunHandlesTenEntriesAndTheNextGoesOnWhereItStopped()
        ' None of the twelve files exists, so every entry becomes a File does not exist row.
        Dim entries As String() = Enumerable.Range(1, 12).Select(Function(i) Path.Combine(Folder, $"{i}.dwg")).ToArray()
        WriteList(entries)
        Using user As New User(User.Click(ListFile, "Start Conversion", "Exit"))
            md_Commands.EduFinder()
            Assert.Equal({"EduFinder", "All files were read!"}, user.Seen)
        End Using
        ' Twelve entries minus the ten that an unlicensed run handles leaves entries 11 and 12 in
        ' the list.
        Assert.Equal(entries.Skip(10), File.ReadAllLines(ListFile))

        Using user As New User(User.Click(ListFile, "Start Conversion", "Exit"))
            md_Commands.EduFinder()
            ' The second run takes the last two entries, shows no message and deletes the emptied
            ' list.
            Assert.Equal({"EduFinder"}, user.Seen)
        End Using
        Assert.False(File.Exists(ListFile))
        ' All twelve entries appear under one header, in their original order.
        Assert.Equal(entries.Select(Function(entry) Path.GetFileName(entry)),
                     File.ReadAllLines(DoneFile).Skip(1).Select(Function(row) row.Split(";"c)(0)))
    End Sub

    <Fact>
    Sub StopEndsASearchAtTheNextFolderAndARunAtTheNextEntry()
        Drawing("top.dwg")
        Drawing("a/a.dwg")
        Drawing("b/b.dwg")
        Using user As New User(Sub(window)
                                   ' Clicks Stop as soon as it shows, so the click lands at the next pause.
                                   Dim stopButton As Control = window.Controls("ButtonStop")
                                   AddHandler stopButton.VisibleChanged,
                                       Sub()
                                           If stopButton.Visible Then window.BeginInvoke(Sub() CType(stopButton, Button).PerformClick())
                                       End Sub
                                   ' Stop is pressed while each job is running, so only two of the
                                   ' three drawings are listed and no entry gets processed.
                                   User.Click(ListFile, "Add DWG Files", "Start Conversion", "Exit")(window)
                               End Sub, User.Click(Nothing, "No"))
            md_Commands.EduFinder()
            Assert.Equal({"EduFinder", CloseQuestion, "Browse For Folder", "2 files were added to the list"}, user.Seen)
        End Using
        Assert.Equal(2, File.ReadAllLines(ListFile).Length)
        ' The stopped run wrote no row, and both listed entries remain.
        Assert.False(File.Exists(DoneFile))
    End Sub

    <Theory>
    <InlineData("Exit")>
    <InlineData("Esc")>
    Sub ExitOrEscClosesTheWindow(key As String)
        Using user As New User(Sub(window)
                                   ' Esc goes through PreProcessMessage as a key press would;
                                   ' either way the window closes without opening another one.
                                   Dim escape As Message = Message.Create(window.Handle, &H100, New IntPtr(Keys.Escape), IntPtr.Zero) ' WM_KEYDOWN
                                   If key = "Exit" Then User.Click(Nothing, "Exit")(window) Else window.PreProcessMessage(escape)
                               End Sub)
            md_Commands.EduFinder()
            Assert.Equal({"EduFinder"}, user.Seen)
        End Using
    End Sub

End Class
