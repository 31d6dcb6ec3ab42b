' Stand-in of the CAD host's application API (a plain replacement: the host can't be had here).
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.EditorInput

Namespace Autodesk.AutoCAD.ApplicationServices

    ''' <summary>An open drawing: its database and the command line that goes with it.</summary>
    Public Class Document
        Public ReadOnly Property Database As Database
        Public ReadOnly Property Editor As New Editor()

        Public Sub New(database As Database)
            Me.Database = database
        End Sub
    End Class

    Public Class DocumentCollection
        Public Property MdiActiveDocument As Document
    End Class

End Namespace

Namespace Autodesk.AutoCAD.ApplicationServices.Core

    Public NotInheritable Class Application
        Private Shared ReadOnly SystemVariables As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Shared ReadOnly Property DocumentManager As New DocumentCollection()

        ''' <summary>The value of a system variable, or Nothing when it is not set.</summary>
        Public Shared Function GetSystemVariable(name As String) As Object
            Dim value As Object = Nothing
            SystemVariables.TryGetValue(name, value)
            Return value
        End Function

        Public Shared Sub SetSystemVariable(name As String, value As Object)
            SystemVariables(name) = value
        End Sub
    End Class

End Namespace
