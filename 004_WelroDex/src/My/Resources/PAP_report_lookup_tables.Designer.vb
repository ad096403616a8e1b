Namespace My.Resources

    '''<summary>
    '''  The strings of My.Resources.PAP_report_lookup_tables. Its ResourceManager is Private, so that
    '''  My.Resources.ResourceManager stays the one of Resources.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module PAP_report_lookup_tables

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this module.
        '''</summary>
        Private ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("My.Resources.PAP_report_lookup_tables", GetType(PAP_report_lookup_tables).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Total_Hours() As String
            Get
                Return ResourceManager.GetString("Total_Hours", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property entitlementFlag() As String
            Get
                Return ResourceManager.GetString("entitlementFlag", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
