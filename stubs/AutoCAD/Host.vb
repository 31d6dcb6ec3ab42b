' Stand-in of the CAD host program (a plain replacement: the host can't be had here). It does the
' host's part for the plug-in beside it and no more: sets ACADVER, opens the drawing named on the
' command line, loads App.dll and calls its Initialize, then runs the commands typed on standard
' input, one a line, until the end of input.
Imports System.IO
Imports System.Reflection
Imports Autodesk.AutoCAD.ApplicationServices
Imports Autodesk.AutoCAD.DatabaseServices
Imports Autodesk.AutoCAD.Runtime

Module Host

    <STAThread>
    Sub Main(args As String())
        Core.Application.SetSystemVariable("ACADVER", If(Environment.GetEnvironmentVariable("ACADVER"), "25.0"))
        Dim db As New Database(args.Length = 0, True)
        If args.Length > 0 Then db.ReadDwgFile(args(0), FileOpenMode.OpenForReadAndReadShare, False, Nothing)
        Core.Application.DocumentManager.MdiActiveDocument = New Document(db)

        Dim plugin As Assembly = Assembly.LoadFrom(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "App.dll"))
        Dim commands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
        For Each t As Type In plugin.GetTypes()
            If GetType(IExtensionApplication).IsAssignableFrom(t) Then
                CType(Activator.CreateInstance(t), IExtensionApplication).Initialize()
            End If
            For Each m As MethodInfo In t.GetMethods()
                Dim command As CommandMethodAttribute = m.GetCustomAttribute(Of CommandMethodAttribute)()
                If command IsNot Nothing Then commands(command.GlobalName) = m
            Next
        Next

        Console.Write("Command: ")
        Dim line As String = Console.ReadLine()
        Do Until line Is Nothing
            Dim name As String = line.Trim()
            Dim m As MethodInfo = Nothing
            If commands.TryGetValue(name, m) Then
                m.Invoke(Nothing, Nothing)
            ElseIf name <> String.Empty Then
                Console.WriteLine("Unknown command """ & name & """.")
            End If
            Console.Write("Command: ")
            line = Console.ReadLine()
        Loop
    End Sub

End Module
