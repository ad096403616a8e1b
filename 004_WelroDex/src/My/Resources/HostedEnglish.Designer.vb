Namespace My.Resources

    '''<summary>
    '''  The strings of My.Resources.HostedEnglish. Its ResourceManager is Private, so that
    '''  My.Resources.ResourceManager stays the one of Resources.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module HostedEnglish

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this module.
        '''</summary>
        Private ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("My.Resources.HostedEnglish", GetType(HostedEnglish).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property CHANGE_ALL() As String
            Get
                Return ResourceManager.GetString("CHANGE_ALL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property COLLECTIVE_AGREEMENT() As String
            Get
                Return ResourceManager.GetString("COLLECTIVE_AGREEMENT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PREFERENCES() As String
            Get
                Return ResourceManager.GetString("PREFERENCES", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SHOW_TERMINATED_STAFF() As String
            Get
                Return ResourceManager.GetString("SHOW_TERMINATED_STAFF", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SITE_COL() As String
            Get
                Return ResourceManager.GetString("SITE_COL", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
