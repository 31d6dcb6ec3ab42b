Imports System.IO
Imports System.Reflection

Namespace LoadSharedAssemblies

    Friend Class LoadSharedDlls

        ''' <summary>
        ''' Lets the domain find an assembly it can't resolve in the DLL of that name in the folder of
        ''' the given assembly, so the plug-in's shared DLLs, the licensing one first, load from beside
        ''' the plug-in.
        ''' </summary>
        Public Shared Sub Patch(domain As AppDomain, plugin As Assembly)
            Dim folder As String = Path.GetDirectoryName(plugin.Location)
            AddHandler domain.AssemblyResolve,
                Function(sender As Object, args As ResolveEventArgs) As Assembly
                    Dim dll As String = Path.Combine(folder, New AssemblyName(args.Name).Name & ".dll")
                    If File.Exists(dll) Then Return Assembly.LoadFrom(dll)
                    Return Nothing
                End Function
        End Sub

    End Class

End Namespace
