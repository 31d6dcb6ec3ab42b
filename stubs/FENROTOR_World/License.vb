' Stand-in of the licensing library (a plain replacement: the real one and its check can't be had
' here). It always refuses: Licensed never answers with the status of a licensed copy, whatever
' the options.
Namespace FENROTOR_World

    Public Class License

        Public Enum TrialMode
            Days_30
        End Enum

        Public Shared Function NewLicense(options As LicenseOptions, name As String) As License
            Return New License()
        End Function

        Public Function Licensed(flag1 As Boolean, flag2 As Boolean, flag3 As Boolean) As String
            Return "Unlicensed"
        End Function

    End Class

    Public Class LicenseOptions
        Public Property AppPath As String
        Public Property iCode As String
        Public Property ProductName As String
        Public Property ProductVersion As Version
        Public Property SpecialKey As String
        Public Property TrialMode As License.TrialMode
        Public Property TrialLimit As Integer
    End Class

End Namespace
