' Stand-in of the CAD host's runtime API (a plain replacement: the host can't be had here).
Namespace Autodesk.AutoCAD.Runtime

    ''' <summary>The host creates the plug-in class that implements this and calls Initialize on load.</summary>
    Public Interface IExtensionApplication
        Sub Initialize()
        Sub Terminate()
    End Interface

    Public Enum CommandFlags
        Modal
    End Enum

    ''' <summary>Marks a method as the command typed as GlobalName.</summary>
    <AttributeUsage(AttributeTargets.Method)>
    Public NotInheritable Class CommandMethodAttribute
        Inherits Attribute

        Public ReadOnly Property GlobalName As String

        Public Sub New(group As String, globalName As String, flags As CommandFlags)
            Me.GlobalName = globalName
        End Sub
    End Class

    ''' <summary>The error the host raises, for instance for a file that is no drawing.</summary>
    Public Class Exception
        Inherits System.Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

End Namespace
