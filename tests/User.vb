Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Stands in for the person at the screen while a command runs. Each window that opens gets the
''' next step given, or, when none is left, its OK button or a close. Seen records the text of each
''' message box and the title of each other window, in order. A window still open after 30 seconds
''' is closed and recorded as timed out, so a test never waits for good.
''' </summary>
Friend NotInheritable Class User
    Implements IDisposable

    Public ReadOnly Seen As New List(Of String)
    Private ReadOnly Steps As Queue(Of Action(Of Form))
    Private ReadOnly Answered As New HashSet(Of Form)
    Private ReadOnly Ticker As New Timer With {.Interval = 20}
    Private ReadOnly Deadline As Date = Date.Now.AddSeconds(30)

    Public Sub New(ParamArray steps As Action(Of Form)())
        Me.Steps = New Queue(Of Action(Of Form))(steps)
        AddHandler Ticker.Tick, AddressOf Look
        Ticker.Start()
    End Sub

    Private Sub Look(sender As Object, e As EventArgs)
        For Each window As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Date.Now > Deadline Then
                Seen.Add("timed out: " & window.Text)
                window.Close()
            ElseIf window.Visible AndAlso Answered.Add(window) Then
                Dim message As Object = window.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic)?.GetValue(window)
                Seen.Add(If(CStr(message), window.Text))
                Dim act As Action(Of Form) = If(Steps.Count > 0, Steps.Dequeue(), Click(Nothing, "OK"))
                window.BeginInvoke(Sub() act(window))
            End If
        Next
    End Sub

    ''' <summary>A step that leaves the window alone.</summary>
    Public Shared ReadOnly Leave As Action(Of Form) = Sub(window) Return

    ''' <summary>A step that types the list path, when one is given, and presses the buttons in turn.</summary>
    Public Shared Function Click(list As String, ParamArray buttons As String()) As Action(Of Form)
        Return Sub(window)
                   If list IsNot Nothing Then window.Controls("TextBoxFileList").Text = list
                   For Each text As String In buttons
                       Dim button As Button = window.Controls.OfType(Of Button)().FirstOrDefault(Function(b) b.Text = text)
                       If button Is Nothing Then window.Close() Else button.PerformClick()
                   Next
               End Sub
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Ticker.Dispose()
    End Sub

End Class
