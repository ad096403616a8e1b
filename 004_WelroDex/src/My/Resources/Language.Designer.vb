Namespace My.Resources

    '''<summary>
    '''  The strings of My.Resources.Language. Its ResourceManager is Private, so that
    '''  My.Resources.ResourceManager stays the one of Resources.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Language

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this module.
        '''</summary>
        Private ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("My.Resources.Language", GetType(Language).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property FontFamily() As String
            Get
                Return ResourceManager.GetString("FontFamily", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
