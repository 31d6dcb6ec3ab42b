' Builds the plugin's license once at load. It fills LicenseOptions from this assembly's folder,
' product name and version plus fixed codes, requests a 30-day trial and stores the result in the
' shared License field that md_Commands.IsLicensed reads. The outcome is reported on the command
' line only when a document is active.
Option Strict On
Imports Autodesk.AutoCAD.EditorInput
Imports Autodesk.AutoCAD.ApplicationServices
Imports FENROTOR_World

Namespace Licensing
    Friend Class LicenseManager
        Friend Shared License As FENROTOR_World.License

        Public Shared Sub InitializeLicense()

            Dim options As New LicenseOptions

            options.AppPath = My.Application.Info.DirectoryPath

            options.iCode = UiStrings.LicenseCode()

            options.ProductName = My.Application.Info.ProductName

            options.ProductVersion = My.Application.Info.Version

            options.SpecialKey = UiStrings.SpecialKey()

            options.TrialMode = FENROTOR_World.License.TrialMode.Days_30

            options.TrialLimit = 30

            Dim doc As Document = Core.Application.DocumentManager.MdiActiveDocument
            ' No drawing may be open at load time, in which case the editor stays Nothing and both
            ' messages are skipped.
            Dim ed As Editor = Nothing

            If Not (doc Is Nothing) Then
                ed = doc.Editor
            End If

            Try
                License = FENROTOR_World.License.NewLicense(options, UiStrings.LicenseName())
                If (Not (ed Is Nothing)) Then
                    ed.WriteMessage(UiStrings.LicenseLoadedMessage())
                End If

            Catch ex As Autodesk.AutoCAD.Runtime.Exception
                ' Only AutoCAD runtime exceptions are handled here; other failures propagate to
                ' StartUp_Class_0.Initialize, and License is not assigned.
                If (Not (ed Is Nothing)) Then
                    ed.WriteMessage(UiStrings.LicenseErrorMessage() & ex.Message)
                End If

            End Try
        End Sub

        Friend Shared Function GetAssemblyInfo() As Microsoft.VisualBasic.ApplicationServices.AssemblyInfo
            Return New Global.Microsoft.VisualBasic.ApplicationServices.AssemblyInfo(System.Reflection.Assembly.GetExecutingAssembly)
        End Function
    End Class
End Namespace
