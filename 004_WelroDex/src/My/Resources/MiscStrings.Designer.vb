Namespace My.Resources

    '''<summary>
    '''  The strings of My.Resources.MiscStrings. Its ResourceManager is Private, so that
    '''  My.Resources.ResourceManager stays the one of Resources.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module MiscStrings

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this module.
        '''</summary>
        Private ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("My.Resources.MiscStrings", GetType(MiscStrings).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property MISC_COL_SPAN_STAFF_AT() As String
            Get
                Return ResourceManager.GetString("MISC_COL_SPAN_STAFF_AT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MISC_ROSTER_DAY_FOOTER_CAPTION_CLOSE() As String
            Get
                Return ResourceManager.GetString("MISC_ROSTER_DAY_FOOTER_CAPTION_CLOSE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MISC_ROSTER_DAY_FOOTER_CAPTION_REQ_STAFF() As String
            Get
                Return ResourceManager.GetString("MISC_ROSTER_DAY_FOOTER_CAPTION_REQ_STAFF", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MISC_ROSTER_DAY_HEADER_CAPTION_CLOSE() As String
            Get
                Return ResourceManager.GetString("MISC_ROSTER_DAY_HEADER_CAPTION_CLOSE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MISC_ROSTER_DAY_HEADER_CAPTION_REQ_STAFF() As String
            Get
                Return ResourceManager.GetString("MISC_ROSTER_DAY_HEADER_CAPTION_REQ_STAFF", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
