' Scans a folder for DWG drawings inside AutoCAD and records one CSV row per drawing, including
' the value written as Is_EDU. ButtonAddDwgFiles_Click appends the found paths to a list file.
' ButtonStart_Click then consumes that list one entry at a time, reading each drawing through
' ReadInfoDwg and appending its result to DoneDWGs.csv beside the list. The shared bStop flag is
' set by the Stop button and polled by the processing loop between drawings. When bDialog is
' False, the Load handler reads both paths from the AutoCAD command line and chains the search,
' the processing and the closing without any clicks.
#Region "Imports"
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput
Imports System.IO
Imports System.Text
#End Region

Namespace EduFinderCommands
Public Class Form1

    ''' <summary>
    ''' Shared across instances. The processing loop checks it once per drawing, and both
    ''' long-running handlers reset it to False when they finish.
    ''' </summary>
    Public Shared bStop As Boolean = False
    
    ''' <summary>
    ''' Number of drawings processed in the current Start run. It is reset to 0 at the start of each
    ''' run and shown against lTotalDwgs.
    ''' </summary>
    Public lCounter As Long
    ''' <summary>
    ''' Length of the list on the first pass of a run. After a stopped run resumes, it counts only
    ''' the entries still left, not the first total.
    ''' </summary>
    Public lTotalDwgs As Long

    ''' <summary>
    ''' Shown in the status bar on every timer tick while the DWG search runs; nothing in this class
    ''' assigns it.
    ''' </summary>
    Public Shared sFolder As String = String.Empty

    ''' <summary>
    ''' List file path typed at the command-line prompt. It is also copied into TextBoxFileList,
    ''' which is the value the handlers actually read.
    ''' </summary>
    Public Shared logFile As String = String.Empty
    ''' <summary>
    ''' Search folder typed at the command-line prompt. It is used instead of the folder dialog when
    ''' bDialog is False.
    ''' </summary>
    Public Shared sFolderCmd As String = String.Empty
    ''' <summary>
    ''' Builds or extends the list file by appending the full path of each DWG found, one per line.
    ''' Pressing it twice against the same list therefore adds the files again. With bDialog False
    ''' it always takes the command-line folder and hands over to ButtonStart_Click at the end.
    ''' </summary>
    Private Sub ButtonAddDwgFiles_Click(sender As Object, e As EventArgs) Handles ButtonAddDwgFiles.Click
        Try
            If Me.TextBoxFileList.Text <> String.Empty Then
                ' Opens the folder dialog in the directory of the current list file, but only when
                ' that directory exists.
                If IO.Directory.Exists(IO.Path.GetDirectoryName(Me.TextBoxFileList.Text)) = True Then
                    FolderBrowserDialog1.SelectedPath = IO.Path.GetDirectoryName(Me.TextBoxFileList.Text)
                End If
            End If

            Dim bClose As Boolean = False
            Dim sLogFile As String = Me.TextBoxFileList.Text
            If sLogFile = String.Empty Then
                MessageBox.Show("No log file specified!", sTitle)
                Exit Sub
            End If

            Dim sSearchFolder As String
            ' In dialog mode the user decides whether to chain straight into processing.
            ' Cancelling the folder dialog abandons the add before any control is disabled.
            If bDialog = True Then
                If MessageBox.Show("Do you want to close EduFinder after job completion?", sTitle, MessageBoxButtons.YesNo) = Windows.Forms.DialogResult.Yes Then
                    bClose = True
                End If

                If FolderBrowserDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                    Try
                        sSearchFolder = FolderBrowserDialog1.SelectedPath

                    Catch ex As Exception
                        MessageBox.Show("Error setting search folder: " & ex.Message, sTitle)
                    End Try
                Else
                    Exit Sub
                End If
            Else
                bClose = True
                sSearchFolder = sFolderCmd

            End If

            ' Locks the form while the search runs. Both the normal path and the outer Catch
            ' re-enable the same controls.
            Me.ButtonStop.Visible = True
            Me.ButtonAddDwgFiles.Enabled = False
            Me.ButtonBrowse.Enabled = False
            Me.ButtonExit.Enabled = False
            Me.TextBoxFileList.Enabled = False
            Me.ButtonStart.Enabled = False

            Me.ToolStripStatusLabel1.Text = String.Empty
            Me.Timer1.Enabled = True
            Me.Timer1.Start()

            ' Captured before the writer below can create the file, so it tells whether the list
            ' existed before this add.
            Dim bExist As Boolean = System.IO.File.Exists(sLogFile)

            Dim oFiles As New FileSearchClass
            Me.UseWaitCursor = True

            Try
                ' A failed search only shows a message; the method goes on with whatever
                ' oFiles.Files holds.
                oFiles.Search(sSearchFolder, "*.dwg", Nothing, True)
            Catch ex As Exception
                MessageBox.Show("Error creating the list of DWG files: " & ex.Message, sTitle)
            End Try

            Try
                ' Appends with Unicode encoding, the same encoding ButtonStart_Click uses when it
                ' rewrites this file. Entries that cannot be used as FileInfo go instead to
                ' ErrorInfoDWGFiles.csv in the list's folder.
                Using sw As New StreamWriter(sLogFile, True, Encoding.Unicode)
                    Using swError As New StreamWriter(IO.Path.GetDirectoryName(sLogFile) & "\ErrorInfoDWGFiles.csv", True, Encoding.Unicode)
                        For Each x In oFiles.Files
                            Try
                                Dim fi As FileInfo = x
                                sw.WriteLine(fi.FullName)
                            Catch ex As Exception
                                Try
                                    swError.WriteLine(x)
                                Catch
                                End Try
                            End Try
                        Next
                    End Using
                End Using

            Catch ex As Exception
                MessageBox.Show("Error filling listbox with files: " & ex.Message, sTitle)
                ' Rethrown so the outer Catch stops the timer and restores the controls before the
                ' handler leaves.
                Throw

            End Try
            ' Counts are reported only when the form stays open, so in the chained close mode no
            ' message box blocks the run.
            If bClose = False Then
                If bExist = True Then
                    Select Case oFiles.Files.Count
                        Case 0
                            MessageBox.Show("No DWG files were found in this directory!", sTitle)
                        Case 1
                            MessageBox.Show("Added 1 file to the list", sTitle)
                        Case Else
                            MessageBox.Show(oFiles.Files.Count.ToString & " files were added to the list", sTitle)
                    End Select
                Else
                    Select Case oFiles.Files.Count
                        Case 0
                            MessageBox.Show("No DWG files were found in this directory!", sTitle)
                        Case 1
                            MessageBox.Show("Added 1 file to the list", sTitle)
                        Case Else
                            MessageBox.Show(oFiles.Files.Count.ToString & " files were added to the list", sTitle)
                    End Select
                End If
            End If

            Me.Timer1.Enabled = False
            Me.Timer1.Stop()
            bStop = False
            Me.UseWaitCursor = False
            Me.ButtonStop.Visible = False
            Me.ButtonAddDwgFiles.Enabled = True
            Me.ButtonBrowse.Enabled = True
            Me.ButtonExit.Enabled = True
            Me.TextBoxFileList.Enabled = True
            Me.ButtonStart.Enabled = True
            System.Threading.Thread.Sleep(100)
            ' Starts processing the new list straight away, then closes the form.
            If bClose = True Then
                ButtonStart_Click(sender, e)
                Me.Close()
            End If

        Catch ex As Exception
            Me.Timer1.Enabled = False
            Me.Timer1.Stop()
            bStop = False
            Me.UseWaitCursor = False
            Me.ButtonStop.Visible = False
            Me.ButtonAddDwgFiles.Enabled = True
            Me.ButtonBrowse.Enabled = True
            Me.ButtonExit.Enabled = True
            Me.TextBoxFileList.Enabled = True
            Me.ButtonStart.Enabled = True
            MessageBox.Show("Error searching for all dwg files: " & ex.Message, sTitle)

        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the shared sFolder into the status bar. The timer is enabled only while the search
    ''' runs.
    ''' </summary>
    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Me.ToolStripStatusLabel1.Text = sFolder
    End Sub

    ''' <summary>
    ''' Only picks a file name. With CheckFileExists and OverwritePrompt off, an existing list can
    ''' be chosen, and a later add appends to it rather than replacing it.
    ''' </summary>
    Private Sub ButtonBrowse_Click(sender As Object, e As EventArgs) Handles ButtonBrowse.Click
        Try

            Me.SaveFileDialog1.CheckFileExists = False
            Me.SaveFileDialog1.CreatePrompt = False
            Me.SaveFileDialog1.OverwritePrompt = False
            Me.SaveFileDialog1.AddExtension = True
            Me.SaveFileDialog1.CheckPathExists = True
            Me.SaveFileDialog1.DefaultExt = "csv"
            Me.SaveFileDialog1.Filter = "CSV|*.csv"
            Me.SaveFileDialog1.FileName = "Info.csv"
            Me.SaveFileDialog1.Title = "Store DWG file names and information in CSV file"

            If Me.SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
                Me.TextBoxFileList.Text = Me.SaveFileDialog1.FileName
            End If

        Catch ex As Exception
            MessageBox.Show("Error selecting log file: " & ex.Message, sTitle)

        End Try
    End Sub

    Private Sub ButtonExit_Click(sender As Object, e As EventArgs) Handles ButtonExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Only raises the flag. The loop sees it at its next check, so the drawing already being read
    ''' is finished and recorded first.
    ''' </summary>
    Private Sub ButtonStop_Click(sender As Object, e As EventArgs) Handles ButtonStop.Click
        bStop = True
        Me.ButtonStop.Visible = False

    End Sub

    ''' <summary>
    ''' Consumes the list file as a queue. Each pass rereads the file, takes its first line, records
    ''' that drawing and rewrites the file without it, so a stopped run resumes at the next
    ''' unprocessed drawing. Example with three entries: the first three passes leave two lines,
    ''' then one, then delete the file. The fourth pass finds no file and jumps to Not_Found,
    ''' leaving the status at 3 of 3.
    ''' </summary>
    Private Sub ButtonStart_Click(sender As Object, e As EventArgs) Handles ButtonStart.Click
        Try
            Me.ToolStripStatusLabel1.Text = String.Empty
            lCounter = 0
            Application.DoEvents()
            If IO.File.Exists(Me.TextBoxFileList.Text) = False Then
                MessageBox.Show("The file " & Me.TextBoxFileList.Text & " does not exist!", sTitle)
                Exit Sub
            End If

            Me.ButtonStop.Visible = True
            Me.ButtonAddDwgFiles.Enabled = False
            Me.ButtonBrowse.Enabled = False
            Me.ButtonExit.Enabled = False
            Me.TextBoxFileList.Enabled = False
            Me.ButtonAddDwgFiles.Enabled = False
            Me.ButtonStart.Enabled = False
            Me.UseWaitCursor = True

            Dim bFirst As Boolean = True

            ' Read once per run. Together with md_Commands._isInitialized, it decides in the loop
            ' condition whether processing goes past ten drawings.
            Dim bShow As Boolean = md_Commands.IsLicensed()

            Try

                Dim oWatch As New Stopwatch
                oWatch.Start()
                Dim milliseconds As Long
                Do
                    ' Lets the Stop click and repaints through, since the loop runs on the UI
                    ' thread.
                    Application.DoEvents()
                    If bStop = True Then
                        GoTo Not_Found
                    End If

                    'Listbox file
                    Dim sLogFile As String = Me.TextBoxFileList.Text
                    ' Results always go to DoneDWGs.csv in the same folder as the list file.
                    Dim sDoneFile As String = IO.Path.GetDirectoryName(Me.TextBoxFileList.Text) & "\DoneDWGs.csv"

                    If System.IO.File.Exists(sLogFile) = False Then
                        GoTo Not_Found
                    End If

                    If sDoneFile = String.Empty Then
                        MessageBox.Show("No failedlog file file specified!", sTitle)
                        GoTo Not_Found
                    End If

                    If System.IO.Directory.Exists(IO.Path.GetDirectoryName(sDoneFile)) = False Then
                        MessageBox.Show("Directory to store log file does not exist: " & IO.Path.GetDirectoryName(sDoneFile) & "!", sTitle)
                        GoTo Not_Found
                    End If

                    ' The whole list is reread on every pass, so changes made to the file between
                    ' drawings are picked up, and each pass costs more as the list grows.
                    Dim aFiles As String() = IO.File.ReadAllLines(sLogFile)

                    If aFiles.Length = 0 Then
                        MessageBox.Show("There are no files in the list: " & sLogFile, sTitle)
                        GoTo Not_Found
                    End If

                    If bFirst = True Then
                        lTotalDwgs = aFiles.Length
                        bFirst = False
                    End If

                    Dim sFile As String = aFiles(0)
                    Dim bExistFile As Boolean = False
                    Dim sAuthor As String = String.Empty
                    Dim bIsEDU As Boolean = False
                    Dim sError As String = String.Empty

                    ' An empty line or a missing file skips the drawing read, but still consumes
                    ' the entry and produces a row.
                    If sFile <> String.Empty AndAlso IO.File.Exists(sFile) = True Then
                        bExistFile = True
                        ' ReadInfoDwg catches only AutoCAD runtime errors. Any other exception
                        ' reaches the Catch below before the list is rewritten, so that drawing
                        ' stays first in the list.
                        bIsEDU = ReadInfoDwg(sFile, sError, sAuthor)
                    End If

                    Try
                        ' The last entry deletes the list instead of leaving an empty file. The
                        ' next pass then finds no file and leaves through Not_Found.
                        If aFiles.Length = 1 Then
                            'Delete input file
                            IO.File.Delete(sLogFile)
                        Else
                            'Write new Log file
                            Using sw As New StreamWriter(sLogFile, False, Encoding.Unicode)
                                For i As Integer = 1 To aFiles.Length - 1
                                    sw.WriteLine(aFiles(i))
                                Next
                            End Using
                        End If
                    Catch ex As Exception
                        MessageBox.Show("Error opening the failed files log file: " & ex.Message, sTitle)
                        GoTo Not_Found
                    End Try

                    Dim bNew As Boolean = False
                    ' The header is written only when this pass creates DoneDWGs.csv, so later
                    ' runs append under the same header.
                    If System.IO.File.Exists(sDoneFile) = False Then
                        bNew = True
                    End If

                    Using sw As New StreamWriter(sDoneFile, True, Encoding.Unicode)
                        'Write headers if necessary
                        If bNew = True Then
                            sw.WriteLine("DWG File;Path;Is_EDU;Last_Modified;Safety_Copy_created;Error")

                        End If

                        'Write the DWG file
                        Try
                            Dim fi As New IO.FileInfo(sFile)
                            If bExistFile = True Then
                                ' Fields are separated by semicolons. The fifth field carries the
                                ' author from the drawing's summary info, and the sixth carries
                                ' any AutoCAD error text.
                                sw.WriteLine(Path.GetFileName(sFile) & ";" & Path.GetDirectoryName(sFile) & ";" & bIsEDU.ToString & ";" & fi.LastWriteTime.ToString & ";" & sAuthor & ";" & sError)
                            Else
                                sw.WriteLine(Path.GetFileName(sFile) & ";" & Path.GetDirectoryName(sFile) & ";" & ";" & ";" & "File does not exist")
                            End If
                        Catch ex As Exception
                            Try
                                ' Fallback that splits the entry on its last backslash by hand.
                                ' With no backslash, Substring(0, -1) throws, and the next Catch
                                ' writes the raw entry into both the name and path fields.
                                sw.WriteLine(sFile.Substring(sFile.LastIndexOf("\") + 1) & ";" & sFile.Substring(0, sFile.LastIndexOf("\")) & ";" & ";" & ";" & "Error opening the DWG file: " & ex.Message)
                            Catch ex2 As Exception
                                sw.WriteLine(sFile & ";" & sFile & ";" & ";" & ";" & "Error opening the DWG file: " & ex.Message)

                            End Try

                        End Try

                    End Using

                    ' Counts every consumed entry, including missing files and failed reads.
                    lCounter += 1
                    ' Throttles status updates to about one every 500 ms. Because milliseconds
                    ' starts at 0, the first update appears only after half a second of work.
                    If oWatch.Elapsed.TotalMilliseconds > milliseconds + 500 Then

                        Me.ToolStripStatusLabel1.Text = lCounter.ToString & " of " & lTotalDwgs.ToString

                        milliseconds = oWatch.Elapsed.TotalMilliseconds
                    End If

                Loop While md_Commands._isInitialized OrElse bShow OrElse lCounter < 10
                ' Reached only when the loop condition turns False, which happens after ten
                ' drawings when bShow and md_Commands._isInitialized are both False. The rest of
                ' the list is left for a later run.
                MessageBox.Show("All files were read!", sTitle)
' Stop, a missing list, a list that cannot be rewritten and validation failures jump here and
' skip the completion message.
Not_Found:

            Catch ex As Exception
                MessageBox.Show("Error reading files: " & ex.Message, sTitle)

            End Try

            ' Shows the final count even after a stop or an error, since the throttled update may
            ' lag behind.
            Me.ToolStripStatusLabel1.Text = lCounter.ToString & " of " & lTotalDwgs.ToString

        Catch ex As Exception
            MessageBox.Show("Error starting search: " & ex.Message, sTitle)
        End Try

        bStop = False
        Me.UseWaitCursor = False
        Me.ButtonStop.Visible = False
        Me.ButtonAddDwgFiles.Enabled = True
        Me.ButtonBrowse.Enabled = True
        Me.ButtonExit.Enabled = True
        Me.TextBoxFileList.Enabled = True
        Me.ButtonAddDwgFiles.Enabled = True
        Me.ButtonStart.Enabled = True
        ' In command mode the form closes itself after processing, whatever the outcome.
        If bDialog = False Then
            Me.Close()
        End If


    End Sub

    ''' <summary>
    ''' Reads one drawing without making it the active document and returns its IsEmr value, which
    ''' the caller writes as Is_EDU. On an AutoCAD runtime error, the message goes into sError and
    ''' the author is cleared. The function then ends without Return, so it yields False.
    ''' </summary>
    Private Function ReadInfoDwg(ByVal sFileName As String, ByRef sError As String, ByRef sAuthor As String) As Boolean
        sError = String.Empty

        ' Creates an empty database with no document attached. Using disposes it, so each drawing
        ' is closed before the next one is read.
        Using dbx As New Database(False, True)
            Try
                ' Opens the drawing read-only with sharing, so drawings that are open elsewhere
                ' can still be read.
                dbx.ReadDwgFile(sFileName, FileOpenMode.OpenForReadAndReadShare, False, Nothing)
                sAuthor = dbx.SummaryInfo.Author
                Return dbx.IsEmr

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                sError = ex.Message
                sAuthor = String.Empty

            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs on form load. In command mode it asks in the AutoCAD editor for the list path and then
    ''' the search folder, and starts the add, which chains into processing and closing. Cancelling
    ''' either prompt leaves the form open with nothing started.
    ''' </summary>
    Private Sub Cmd_Start(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.ToolStripStatusLabel1.Text = String.Empty
        If bDialog = False Then
            Dim ed As Editor = Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.MdiActiveDocument.Editor

            Dim pso As New PromptStringOptions("Give path of log file:")
            ' Lets paths with spaces be typed, since otherwise a space would end the input.
            pso.AllowSpaces = True
            Dim psr As PromptResult = ed.GetString(pso)
            If psr.Status = PromptStatus.OK Then
                logFile = psr.StringResult
                Me.TextBoxFileList.Text = logFile
                pso = New PromptStringOptions("Give search folder:")
                pso.AllowSpaces = True
                psr = ed.GetString(pso)
                If psr.Status = PromptStatus.OK Then
                    sFolderCmd = psr.StringResult

                    ButtonAddDwgFiles_Click(sender, e)
                Else
                    Exit Sub

                End If
            Else
                Exit Sub

            End If
        End If
    End Sub

End Class
End Namespace
