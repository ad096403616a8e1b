Namespace My

    Partial Friend NotInheritable Class MySettings

        ''' <summary>
        ''' The address of the legacy data service, kept in the user settings of the app config
        ''' (ChangeAppConfigXML in _comodMain rewrites its value there).
        ''' </summary>
        <Global.System.Configuration.UserScopedSettingAttribute(),
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
         Global.System.Configuration.DefaultSettingValueAttribute("")>
        Public Property Ralderex_Server_Name() As String
            Get
                Return CType(Me("Ralderex_Server_Name"), String)
            End Get
            Set(ByVal value As String)
                Me("Ralderex_Server_Name") = value
            End Set
        End Property
    End Class

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>
    Friend Module MySettingsProperty

        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>
        Friend ReadOnly Property Settings() As Global.My.MySettings
            Get
                Return Global.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
