Namespace WelroDex
''' <summary>
''' The look in force for this session.
''' </summary>
Public Module modMain

    ''' <summary>The colours of the skin in force (the active theme of Helpers2.SkinModule).</summary>
    Public ReadOnly Property rThisSkin As clsSkin2.clTheme
        Get
            Return Helpers2.SkinModule.CreateTheme()
        End Get
    End Property
End Module
End Namespace
