''' <summary>
''' The plug-in's texts and licensing codes, each read by its own name from the embedded resources
''' through ResourceStrings.
''' </summary>
Friend NotInheritable Class UiStrings

    ''' <summary>
    ''' Read passes ResourceStrings.Culture on every call, so changing that culture between calls
    ''' changes the text every accessor returns. ResourceManager falls back through parent cultures
    ''' to the neutral resources, and it returns Nothing when no resource has the name.
    ''' </summary>
    Private Shared Function Read(name As String) As String
        Return Licensing.ResourceStrings.ResourceManager.GetString(name, Licensing.ResourceStrings.Culture)
    End Function

    ''' <summary>
    ''' NameOf makes each method's own name the resource key. Renaming an accessor changes the key
    ''' it reads, so the resource entry must be renamed with it.
    ''' </summary>
    Friend Shared Function Title() As String
        Return Read(NameOf(Title))
    End Function

    Friend Shared Function UnsupportedVersionMessage() As String
        Return Read(NameOf(UnsupportedVersionMessage))
    End Function

    Friend Shared Function ErrorMessage() As String
        Return Read(NameOf(ErrorMessage))
    End Function

    Friend Shared Function VersionVariable() As String
        Return Read(NameOf(VersionVariable))
    End Function

    Friend Shared Function ConsoleFileName() As String
        Return Read(NameOf(ConsoleFileName))
    End Function

    Friend Shared Function EmrSuffix() As String
        Return Read(NameOf(EmrSuffix))
    End Function

    Friend Shared Function StandardSuffix() As String
        Return Read(NameOf(StandardSuffix))
    End Function

    Friend Shared Function LicensedStatus() As String
        Return Read(NameOf(LicensedStatus))
    End Function

    Friend Shared Function NoDirectoryMessage() As String
        Return Read(NameOf(NoDirectoryMessage))
    End Function

    Friend Shared Function DirectoryParamName() As String
        Return Read(NameOf(DirectoryParamName))
    End Function

    Friend Shared Function DefaultFileMask() As String
        Return Read(NameOf(DefaultFileMask))
    End Function

    Friend Shared Function DefaultDirectoryMask() As String
        Return Read(NameOf(DefaultDirectoryMask))
    End Function

    ''' <summary>
    ''' The licensing codes come from the same resource table and culture as the user texts, so a
    ''' localized resource set must carry them too.
    ''' </summary>
    Friend Shared Function LicenseCode() As String
        Return Read(NameOf(LicenseCode))
    End Function

    Friend Shared Function SpecialKey() As String
        Return Read(NameOf(SpecialKey))
    End Function

    Friend Shared Function LicenseName() As String
        Return Read(NameOf(LicenseName))
    End Function

    Friend Shared Function LicenseLoadedMessage() As String
        Return Read(NameOf(LicenseLoadedMessage))
    End Function

    Friend Shared Function LicenseErrorMessage() As String
        Return Read(NameOf(LicenseErrorMessage))
    End Function

End Class
