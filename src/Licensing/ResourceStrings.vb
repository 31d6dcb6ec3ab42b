' Gives access to the plugin's embedded string resources through a ResourceManager that is created
' on first read and reused on every later read. Culture holds an optional culture override and is
' Nothing until something sets it.
Option Strict On
Option Explicit On

Namespace Licensing

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module ResourceStrings

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend ReadOnly Property ResourceManager() As System.Resources.ResourceManager
            Get
                ' Created only on first access, for the resource set named
                ' EduFinderCommands.Resources inside this module's own assembly; later reads
                ' return the cached instance.
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New System.Resources.ResourceManager("EduFinderCommands.Resources", GetType(ResourceStrings).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>
        Friend Property Culture() As System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal Value As System.Globalization.CultureInfo)
                resourceCulture = Value
            End Set
        End Property

        Private resourceMan As System.Resources.ResourceManager
        Private resourceCulture As System.Globalization.CultureInfo
    End Module
End Namespace
