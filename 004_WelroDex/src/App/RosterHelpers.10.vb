Imports ObsaTo
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.ServiceModel
Imports WelroDex.modSubmitted

Namespace App
Partial Module RosterHelpers

#Region " Classes "

#Region " 2.1 "

    <Serializable()> _
    Partial Public Class AutoSaveImageAPI1

        'For Deserializing saved Roster at start up
        ''' <summary>
        ''' Binary serialization records field names, so renaming these fields stops earlier saves
        ''' from loading.
        ''' </summary>
        Public StartDate As DateTime
        Public RotationWeek As Integer
        Public TemplateName As String

        ''' <summary>
        ''' Shared, so it is not written into the saved snapshot.
        ''' </summary>
        Private Shared _cachedInstance As AutoSaveImageAPI1

    End Class

#End Region

#End Region

End Module
End Namespace
