' Stand-in of the CAD host's command line (a plain replacement: the host can't be had here). It
' writes to standard output and reads answers from standard input.
Namespace Autodesk.AutoCAD.EditorInput

    Public Enum PromptStatus
        OK
        Cancel
    End Enum

    Public Class PromptStringOptions
        Public ReadOnly Property Message As String
        Public Property AllowSpaces As Boolean

        Public Sub New(message As String)
            Me.Message = message
        End Sub
    End Class

    Public Class PromptResult
        Public Property Status As PromptStatus
        Public Property StringResult As String
    End Class

    Public Class Editor

        Public Sub WriteMessage(message As String)
            Console.WriteLine(message)
        End Sub

        ''' <summary>Prints the prompt and reads one line; the end of input cancels.</summary>
        Public Function GetString(options As PromptStringOptions) As PromptResult
            Console.Write(options.Message & " ")
            Dim line As String = Console.ReadLine()
            If line Is Nothing Then Return New PromptResult With {.Status = PromptStatus.Cancel}
            Return New PromptResult With {.Status = PromptStatus.OK, .StringResult = line}
        End Function

    End Class

End Namespace
