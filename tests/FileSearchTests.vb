Imports System.IO
Imports EduFinderCommands
Imports Xunit

Public Class FileSearchTests
    Inherits HostTest

    ''' <summary>
    ''' Sorting the names keeps the checks independent of the order in which the file system lists
    ''' entries.
    ''' </summary>
    Private Shared Function Names(found As ArrayList) As String()
        Return found.Cast(Of FileSystemInfo)().Select(Function(f) f.Name).OrderBy(Function(n) n).ToArray()
    End Function

    <Fact>
    Sub SearchTakesEachMaskAndRecursesOnlyWhenAsked()
        Drawing("a.dwg")
        Drawing("b.dxf")
        Drawing("c.txt")
        Drawing("sub/d.dwg")
        Dim search As New FileSearchClass()

        ' The empty masks before and after the semicolons add nothing, and the default recursion
        ' reaches sub/d.dwg.
        search.Search(Folder, ";*.dwg;*.dxf;")
        Assert.Equal({"a.dwg", "b.dxf", "d.dwg"}, Names(search.Files))
        Assert.Equal({"sub"}, Names(search.Directories))

        ' With no mask every file matches (c.txt appears), and passing False keeps d.dwg out.
        search.Search(Folder, Nothing, Nothing, False)
        Assert.Equal({"a.dwg", "b.dxf", "c.txt"}, Names(search.Files))
    End Sub

    <Fact>
    Sub SearchWithoutADirectoryThrows()
        Dim ex As ArgumentException = Assert.Throws(Of ArgumentException)(Sub() Call New FileSearchClass().Search())
        ' ParamName must match the spelling that the search uses.
        Assert.Equal("InitalDirectory", ex.ParamName)
    End Sub

End Class
