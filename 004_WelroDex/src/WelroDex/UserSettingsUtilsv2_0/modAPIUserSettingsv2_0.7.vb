' Saves a site's changed user settings by packing the site name, original and changed settings and
' core object into a SettingsExportState, then running SaveUserSettings through DoProcess. The
' returned state becomes a Boolean result plus error text, and outError is set only when that
' state holds messages or is inactive.
Imports ObsaTo.Core

Namespace WelroDex.UserSettingsUtilsv2_0
Partial Public Module modAPIUserSettingsv2_0
#Region "General Public Shared Functions"
#Region "User Settings"
#Region "Write"
    ''' <summary>
    ''' write changed settings for the current SiteName to the API
    ''' </summary>
    Public Function Write(ByVal WL As ObsaTo.Core,
                   ByVal SiteName As String,
                   ByVal OrigUserSettings As UserSettings,
                   ByVal ChangedUserSettings As UserSettings,
                   ByRef outError As String) As Boolean
        Dim Success As Boolean
        Dim tempCredParams As New SettingsExportState
        Dim tmpCredParams As SettingsExportState
        tempCredParams.Name = SiteName
        tempCredParams.Settings = OrigUserSettings
        tempCredParams.OtherSettings = ChangedUserSettings
        tempCredParams.Core = WL
        Dim ErrorString As String
        Dim a As Integer
        Dim Cancelled As Boolean = False
        ' The result is cast back to SettingsExportState, and a Nothing result counts as failure.
        tmpCredParams = CType(DoProcess(Nothing,
                                  AddressOf SaveUserSettings,
                                  tempCredParams,
                                  "",
                                  "",
                                  Cancelled,
                                  True,
                                  False), SettingsExportState)

        If IsNothing(tmpCredParams) = False Then
            ' An inactive state is a failure whose Path field carries the error text.
            If tmpCredParams.IsActive = True Then
                ' Messages from an active state are joined one per line; two entries give first &
                ' vbNewLine & second, yet the function still returns True.
                If tmpCredParams.Values.Count > 0 Then
                    ErrorString = ""
                    For a = 0 To tmpCredParams.Values.Count - 1
                        ErrorString &= If(ErrorString = "", "", vbNewLine) & tmpCredParams.Values(a)
                    Next
                    outError = ErrorString
                End If
            Else
                outError = tmpCredParams.Path
                GoTo ErrorHand
            End If
        Else
            GoTo ErrorHand
        End If
        Success = True
        GoTo EndHand
' Both failure branches jump here so Success ends False.
ErrorHand:
        Success = False
EndHand:
        Return Success
    End Function
#End Region
#End Region
#End Region
End Module
End Namespace
