' Declares two private classes inside the partial module that hold only fields, each grouping
' settings objects, string lists, a flag and a Core reference so related values travel together as
' one object.
Imports ObsaTo
Imports WelroDex.modAPIv2_0
Imports ObsaTo.Core
Imports ObsaTo.Core.UserSettings
Imports WelroDex.MessageBox.modMessageBox
Imports WelroDex.modGeneralRoutinesv3_0
Namespace WelroDex.UserSettingsUtilsv2_0
Partial Public Module modAPIUserSettingsv2_0

#Region "Base Enhanced API Routines"

    ''' <summary>
    ''' Names, Lines and Notes start as empty lists. UserSettingsList, both settings fields,
    ''' Mappings and Core stay Nothing until a caller assigns them.
    ''' </summary>
    Private Class ProcessResult
        Public CurrentSettings As UserSettings
        Public PreviousSettings As UserSettings
        Public UserSettingsList As List(Of UserSettings)
        Public Mappings As Mappings
        Public Names As New List(Of String)
        Public Lines As New List(Of String)
        Public Notes As New List(Of String)
        Public Title As String
        Public IsEnabled As Boolean
        Public Core As Core
    End Class

    ''' <summary>
    ''' Values has no initializer, so it is Nothing until assigned and must be set before items are
    ''' added.
    ''' </summary>
    Private Class SettingsExportState
        Public Name As String
        Public Settings As UserSettings
        Public OtherSettings As UserSettings
        Public Path As String
        Public Values As List(Of String)
        Public IsActive As Boolean
        Public Core As Core
    End Class

#End Region


End Module
End Namespace
