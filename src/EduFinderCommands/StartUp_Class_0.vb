' Implements AutoCAD's extension entry points: when the assembly loads, Initialize first patches
' shared-assembly loading for the current AppDomain against this assembly, then sets up the
' license that md_Commands.IsLicensed later reads; Terminate does nothing.
Imports Autodesk.AutoCAD.Runtime
Imports System.Reflection

Namespace EduFinderCommands

    Public Class StartUp_Class_0
        Implements IExtensionApplication

        Public Sub Initialize() Implements IExtensionApplication.Initialize
            LoadSharedAssemblies.LoadSharedDlls.Patch(AppDomain.CurrentDomain, Assembly.GetExecutingAssembly())
            Licensing.LicenseManager.InitializeLicense()
        End Sub ' IExtensionApplication.Initialize

        Public Sub Terminate() Implements IExtensionApplication.Terminate
        End Sub ' IExtensionApplication.Terminate

    End Class

End Namespace
