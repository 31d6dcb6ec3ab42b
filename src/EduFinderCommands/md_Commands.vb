' Defines the plugin's AutoCAD commands and a folder search used together with the Form1 window.
' Each command first calls ValidCadVersion with 25.1 and stops with a message box when the running
' version is newer or unreadable. EduFinder and -EduFinder differ only in the bDialog value they
' set before showing Form1 modally, while EduFinderConsole writes the active drawing's original
' file name plus a suffix that depends on the education flag to a text file beside the assembly.
' FileSearchClass walks folders depth first, publishing the current folder through Form1.sFolder
' and stopping as soon as Form1.bStop becomes True.
Option Strict Off
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime
Imports System.IO
Imports System.Windows.Forms

Namespace EduFinderCommands
    Public Class md_Commands

        Friend _isRunning As Boolean
        Friend Shared _isInitialized As Boolean = False
        ''' <summary>
        ''' Expected status text, read once when the class is first used; IsLicensed compares the
        ''' license library's answer against it.
        ''' </summary>
        Private Shared _licensedValue As String = UiStrings.LicensedStatus()
        Public Shared sTitle As String = UiStrings.Title()

        ''' <summary>
        ''' True only when the license's status string exactly equals _licensedValue; this requires
        ''' LicenseManager.InitializeLicense to have assigned License during startup.
        ''' </summary>
        Friend Shared ReadOnly Property IsLicensed As Boolean
            Get
                Return (Global.Licensing.LicenseManager.License.Licensed(False, False, True) = _licensedValue)
            End Get
        End Property

        ''' <summary>
        ''' Parses the first four characters of the version system variable as a number and accepts
        ''' it only if it does not exceed maxversion; a missing variable or an unparsable prefix
        ''' returns False.
        ''' </summary>
        Public Shared Function ValidCadVersion(maxversion As Double) As Boolean
            'Returns false if attempting to run above a higher version
            Dim isValid As Boolean = False
            Dim cadver As Object = Core.Application.GetSystemVariable(UiStrings.VersionVariable())
            If (Not cadver Is Nothing) Then
                ' For example, a version string beginning "24.3" gives 24.3, which passes the 25.1
                ' limit, while one beginning "25.2" fails.
                Dim Ver As String = cadver.ToString.Substring(0, 4)
                Dim dVer As Double = 0
                ' TryParse keeps a malformed prefix from throwing, so isValid simply stays False.
                If Double.TryParse(Ver, dVer) = True Then
                    If dVer <= maxversion Then
                        isValid = True
                    End If
                End If
            End If
            Return isValid
        End Function

        ''' <summary>
        ''' Writes its result rather than showing it, overwriting the same file on every run, so the
        ''' last drawing processed is the only one recorded.
        ''' </summary>
        <CommandMethod("JTBWPLUGINS", "EduFinderConsole", CommandFlags.Modal)>
        Public Shared Sub EduFinder_Console()
            If Not ValidCadVersion(25.1) Then
                MessageBox.Show(UiStrings.UnsupportedVersionMessage(), UiStrings.Title(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            Dim db As Database = doc.Database
            ' The output file sits in the plugin's own folder, not the drawing's, so every drawing
            ' reports to one shared file.
            Dim sPath As String = System.IO.Path.Combine(My.Application.Info.DirectoryPath, UiStrings.ConsoleFileName())

            ' IsEmr is the database's educational-version flag; only the suffix appended to the
            ' original file name depends on it.
            If db.IsEmr Then
                File.WriteAllText(sPath, db.OriginalFileName & UiStrings.EmrSuffix())
            Else
                File.WriteAllText(sPath, db.OriginalFileName & UiStrings.StandardSuffix())
            End If

        End Sub

        ''' <summary>
        ''' Records which command opened Form1: True for EduFinder, False for -EduFinder. Being
        ''' Shared, it holds the value from the most recent launch.
        ''' </summary>
        Public Shared bDialog As Boolean = True

        ''' <summary>
        ''' Dialog variant of the search command; ShowDialog blocks until the form closes.
        ''' </summary>
        <CommandMethod("JTBWPLUGINS", "EduFinder", CommandFlags.Modal)>
        Public Shared Sub EduFinder()
            If Not ValidCadVersion(25.1) Then
                MessageBox.Show(UiStrings.UnsupportedVersionMessage(), UiStrings.Title(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Try
                ' Set before Form1 is constructed, so the value is already in place while the form
                ' is created and shown.
                bDialog = True
                Dim sod As New Form1
                sod.ShowDialog()
                ' Disposed explicitly because a form shown with ShowDialog is only hidden, not
                ' disposed, when it closes.
                sod.Dispose()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' Only AutoCAD runtime exceptions are caught and reported with the shared title;
                ' any other exception type leaves the command.
                MessageBox.Show(UiStrings.ErrorMessage() & ex.Message, sTitle)
            End Try
        End Sub

        ''' <summary>
        ''' The leading hyphen follows AutoCAD's naming for command-line forms of commands; this one
        ''' differs from EduFinder only by clearing bDialog.
        ''' </summary>
        <CommandMethod("JTBWPLUGINS", "-EduFinder", CommandFlags.Modal)>
        Public Shared Sub EduFinderCmd()
            If Not ValidCadVersion(25.1) Then
                MessageBox.Show(UiStrings.UnsupportedVersionMessage(), UiStrings.Title(), MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If

            Try
                bDialog = False
                Dim sod As New Form1
                sod.ShowDialog()
                sod.Dispose()
            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                MessageBox.Show(UiStrings.ErrorMessage() & ex.Message, sTitle)
            End Try

        End Sub

    End Class

    ''' <summary>
    ''' Collects the files and folders under a base directory that match semicolon-separated masks,
    ''' optionally descending into matched subfolders; each Search call resets the Files and
    ''' Directories results.
    ''' </summary>
    Public Class FileSearchClass

        Private Const AllFilesMask As String = "*.*"
        Private Const AllFoldersMask As String = "*"

        'Base search directory object
        Private _InitialDirectory As System.IO.DirectoryInfo
        ''' <summary>
        ''' The mask fields are overwritten by every Search call, so values set through the mask
        ''' properties beforehand are never used in a search.
        ''' </summary>
        Private _DirectoryMask As System.Collections.Specialized.StringCollection
        Private _FileMask As System.Collections.Specialized.StringCollection
        ''' <summary>
        ''' Likewise replaced by Search's Recursive argument, which defaults to True.
        ''' </summary>
        Private _Recursive As Boolean

        'Directories matched
        Private _Directories As System.Collections.ArrayList = New System.Collections.ArrayList()
        'Files matched
        Private _Files As System.Collections.ArrayList = New System.Collections.ArrayList()

        'Base search directory
        Public Property InitialDirectory() As System.IO.DirectoryInfo
            Get
                Return _InitialDirectory
            End Get
            Set(ByVal Value As System.IO.DirectoryInfo)
                _InitialDirectory = Value
            End Set
        End Property

        'Mask for directories
        Public Property DirectoryMask() As System.Collections.Specialized.StringCollection
            Get
                Return _DirectoryMask
            End Get
            Set(ByVal Value As System.Collections.Specialized.StringCollection)
                _DirectoryMask = Value
            End Set
        End Property

        ' Mask for files
        Public Property FileMask() As System.Collections.Specialized.StringCollection
            Get
                Return _FileMask
            End Get
            Set(ByVal Value As System.Collections.Specialized.StringCollection)
                _FileMask = Value
            End Set
        End Property

        ' flag whether to search recursively or not
        Public Property Recursive() As Boolean
            Get
                Return _Recursive
            End Get
            Set(ByVal Value As Boolean)
                _Recursive = Value
            End Set
        End Property

        ' list of all of the directories
        Public ReadOnly Property Directories() As System.Collections.ArrayList
            Get
                ' Returns the live list; Search swaps in a new list each time, so a reference
                ' taken earlier keeps that earlier search's results.
                Return Me._Directories
            End Get
        End Property

        ' list of all of the files
        Public ReadOnly Property Files() As System.Collections.ArrayList
            Get
                Return Me._Files
            End Get
        End Property

        'Constructer
        Public Sub New()
        End Sub

        'Constructer
        Public Sub New(ByVal BaseDirectory As String)
            ' Only wraps the path; a folder that does not exist yields empty results, because
            ' RecursiveSearch swallows the listing error.
            Me.New(New System.IO.DirectoryInfo(BaseDirectory))
        End Sub

        ' constructer with base of type DirectoryInfo
        Public Sub New(ByVal InitialDirectory As System.IO.DirectoryInfo)
            MyBase.New()
            _InitialDirectory = InitialDirectory
        End Sub

        ' perform the search - simple front end
        Public Sub Search(ByVal InitalDirectory As String,
                          Optional ByVal FileMask As String = Nothing,
                          Optional ByVal DirectoryMask As String = Nothing,
                          Optional ByVal Recursive As Boolean = True)
            Me.Search(New System.IO.DirectoryInfo(InitalDirectory),
                      FileMask,
                      DirectoryMask,
                      Recursive)
        End Sub

        ' main search method
        Public Sub Search(Optional ByVal InitalDirectory As System.IO.DirectoryInfo = Nothing,
                          Optional ByVal FileMask As String = Nothing,
                          Optional ByVal DirectoryMask As String = Nothing,
                          Optional ByVal Recursive As Boolean = True)
            ' Fresh lists on each call, so results from different searches never mix.
            _Files = New System.Collections.ArrayList()
            _Directories = New System.Collections.ArrayList()
            '
            ' assign the recursive flag
            '
            _Recursive = Recursive
            '
            ' check for the initial directory
            '
            If Not Information.IsNothing(InitalDirectory) Then
                ' A passed directory also becomes the stored InitialDirectory for later calls that
                ' omit one.
                _InitialDirectory = InitalDirectory
            End If
            '
            ' must have an initial directory
            '
            If Information.IsNothing(_InitialDirectory) Then
                ' Thrown only when neither this call, a constructor nor the property has supplied
                ' a directory.
                Throw New System.ArgumentException(UiStrings.NoDirectoryMessage(), UiStrings.DirectoryParamName())
            End If

            '
            ' deal with file and directory masks if they came in
            ' as null
            '
            If Information.IsNothing(FileMask) OrElse FileMask.Length = 0 Then
                ' A null or empty mask falls back to a single default mask taken from UiStrings.
                Me._FileMask = New System.Collections.Specialized.StringCollection()
                Me._FileMask.Add(UiStrings.DefaultFileMask())
            Else
                'masks were passed so do them
                Me._FileMask = SplitMask(FileMask)
            End If
            ' Directory masks follow the same rule, independently of the file masks.
            If Information.IsNothing(DirectoryMask) OrElse DirectoryMask.Length = 0 Then
                Me._DirectoryMask = New System.Collections.Specialized.StringCollection()
                Me._DirectoryMask.Add(UiStrings.DefaultDirectoryMask())
            Else
                'masks were passed so do them
                Me._DirectoryMask = SplitMask(DirectoryMask)
            End If

            '
            ' now perform the search
            '
            Me.RecursiveSearch(Me._InitialDirectory)
        End Sub

        ' the recursive procedure
        Private Sub RecursiveSearch(ByVal BaseDirectory As System.IO.DirectoryInfo)
            ' Visits one folder: adds its matching files, then its matching subfolders, then
            ' recurses into those subfolders in order, so the walk is depth first and each
            ' folder's files come before anything found below it.
            Try
                ' Form1.bStop is shared cancellation state; checking it on entry, after each child
                ' and after DoEvents lets a stop request end the whole walk quickly.
                If Form1.bStop = True Then
                    Exit Sub
                End If
                ' Publishes the folder currently being searched through a shared Form1 field.
                Form1.sFolder = BaseDirectory.FullName
                Try
                    ' look for files against the list of file masks
                    '
                    Dim sMask As String
                    For Each sMask In Me._FileMask
                        ' Each mask is applied separately and duplicates are not removed, so with
                        ' "*.dwg;*.d*" a drawing file is added twice.
                        _Files.AddRange(BaseDirectory.GetFiles(sMask))
                    Next
                Catch ex As UnauthorizedAccessException
                End Try

                ' Kept separate from the file step, so a folder whose files are denied can still
                ' have its subfolders listed, and a denied subfolder listing skips only this
                ' folder's descent.
                Try
                    ' look for sub-directories that meet the directory mask
                    ' and add to the list
                    '
                    Dim alDirectories As New ArrayList
                    Dim sDirMask As String
                    For Each sDirMask In _DirectoryMask
                        alDirectories.AddRange(BaseDirectory.GetDirectories(sDirMask))
                    Next
                    ' Matched subfolders are recorded before descending, so in Directories each
                    ' level's folders come before their children.
                    _Directories.AddRange(alDirectories)

                    ' should we search recursively into the sub-directories
                    '
                    If _Recursive = True Then
                        Dim searchDirectory As System.IO.DirectoryInfo
                        For Each searchDirectory In alDirectories

                            ' Any other exception inside a child is swallowed by that child's
                            ' outer catch, so its siblings are still searched.
                            RecursiveSearch(searchDirectory)
                            If Form1.bStop = True Then
                                Exit Sub
                            End If

                        Next
                    End If
                Catch ex As UnauthorizedAccessException
                End Try
                ' Pumps pending window messages so the UI stays responsive and a stop request can
                ' set bStop during a long walk.
                System.Windows.Forms.Application.DoEvents()
                If Form1.bStop = True Then
                    Exit Sub
                End If
            Catch ex As System.Exception
            End Try
        End Sub

        ' helper function to parse and split a mask string
        ' with semi-colons
        Private Shared Function SplitMask(ByVal MaskString As String) As System.Collections.Specialized.StringCollection
            ' Turns "*.dwg;*.dxf;" into the two masks "*.dwg" and "*.dxf"; semicolons at either
            ' end are trimmed before splitting.
            Dim sc As System.Collections.Specialized.StringCollection
            If Information.IsNothing(MaskString) Then
                SplitMask = Nothing
                Exit Function
            End If
            ' remove leading and trailing semi-colons
            MaskString = MaskString.Trim(";"c)
            ' A string made only of semicolons, such as ";;", trims to empty and yields Nothing
            ' rather than an empty collection.
            If MaskString.Length = 0 Then
                SplitMask = Nothing
                Exit Function
            End If

            ' Inner empty entries are kept, so "a;;b" gives three masks, one of them empty.
            Dim forAdd() As String = MaskString.Split(";"c)

            sc = New System.Collections.Specialized.StringCollection()
            sc.AddRange(forAdd)

            SplitMask = sc
        End Function

    End Class
End Namespace
