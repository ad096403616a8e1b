' Finds entries in a UserSettings OptAllow list by role name or by API_ID, returning the first
' matching index or -1. SetSplitOptAllowVal uses the ID lookup to fill a value from a time span.
Namespace WelroDex.UserSettingsUtilsv2_0._OptAllowance
Public Module modAPIOptAllowance
    'This module is concerned with all the functions and subs used by the Global and Optional Allowances

#Region "OptAllow"

    Public Function IndexOf(ByVal SiteUserSettings As ObsaTo.Core.UserSettings, ByVal Name As String) As Integer
        With SiteUserSettings.OptAllow
            For I As Integer = 0 To .Count - 1
                If .Item(I).Role = Name Then
                    Return I
                End If
            Next
        End With
        Return -1 'need a return to keep compiler happy
    End Function

    Public Function IndexOfByAPIID(ByVal SiteUserSettings As ObsaTo.Core.UserSettings, ByVal API_ID As Long) As Integer
        Dim upper As Integer = SiteUserSettings.OptAllow.Count - 1
        Dim current As Integer

        For current = 0 To upper
            If SiteUserSettings.OptAllow(current).API_ID = API_ID Then Return current
        Next

        Return -1
    End Function

    Public Sub SetSplitOptAllowVal(ByRef Value As String, ByVal SiteUserSettings As ObsaTo.Core.UserSettings, ByVal OptId As Long, ByVal StartTime As Date, ByVal EndTime As Date)


        Dim I As Integer = IndexOfByAPIID(SiteUserSettings, OptId)


        If I = -1 Then Exit Sub

        Select Case CInt(SiteUserSettings.OptAllow(I).Ptype)

            Case 0 'Time
                ' Only Ptype 0 writes Value; for other types or an unknown ID the caller's string
                ' is left unchanged. Math.Round rounds halves to even, so 90.5 minutes gives "90",
                ' and an EndTime before StartTime gives a negative count.
                Value = CStr(Math.Round((EndTime - StartTime).TotalMinutes, 0))

        End Select
    End Sub

#End Region

End Module
End Namespace
