' Stand-in of the CAD host's drawing database (a plain replacement: the host can't be had here).
' A stand-in drawing is a text file that begins with the version tag AC10, as real drawings do;
' its lines Author=NAME and IsEmr=True give the author and the educational flag.
Imports System.IO

Namespace Autodesk.AutoCAD.DatabaseServices

    Public Enum FileOpenMode
        OpenForReadAndReadShare
    End Enum

    Public Class DatabaseSummaryInfo
        Public Property Author As String = String.Empty
    End Class

    Public Class Database
        Implements IDisposable

        Public ReadOnly Property IsEmr As Boolean
        Public ReadOnly Property OriginalFileName As String = String.Empty
        Public ReadOnly Property SummaryInfo As New DatabaseSummaryInfo()

        Public Sub New(buildDefaultDrawing As Boolean, noDocument As Boolean)
        End Sub

        ''' <summary>Throws the host's exception for a file that can't be read or is no drawing.</summary>
        Public Sub ReadDwgFile(fileName As String, mode As FileOpenMode, allowCPConversion As Boolean, password As String)
            Dim text As String
            Try
                text = File.ReadAllText(fileName)
            Catch ex As System.Exception
                Throw New Global.Autodesk.AutoCAD.Runtime.Exception("Can't read " & fileName & ": " & ex.Message)
            End Try
            If Not text.StartsWith("AC10") Then
                Throw New Global.Autodesk.AutoCAD.Runtime.Exception("Not a drawing file: " & fileName)
            End If
            _OriginalFileName = fileName
            For Each line As String In text.Split({ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
                If line.StartsWith("Author=") Then SummaryInfo.Author = line.Substring("Author=".Length)
                If line = "IsEmr=True" Then _IsEmr = True
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

End Namespace
