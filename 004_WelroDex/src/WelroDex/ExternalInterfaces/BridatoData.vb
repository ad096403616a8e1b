' Reads site data from external services: one function fetches GarviDex settings and departments
' through an ObsaTo.Core client and converts them to clGarviDexSettings, and the other fetches a
' site's staff list through the Sportal REST module; both return Nothing when the fetch reports
' failure.
Imports System.Attribute
Imports ObsaTo
Imports WelroDex.GarviDexSettingsUtilsv2_0
Imports WelroDex.SportalRestAPI

Namespace WelroDex.ExternalInterfaces

    Public Module BridatoData

#Region "Reads"

        ''' <summary>GarviDex Settings</summary>
        Public Function devReadGarvidex(ByVal sitecode As String) As clGarviDexSettings
            Dim m_APIKey As String
            Dim m_APISecret As String
            Dim ObjLoch As ObsaTo.Core
            Dim m_ErrDetails As String

            Dim garvidexsettings As ObsaTo.Core.GarviDexSettings = Nothing
            Dim garvidexdepartments As New ObsaTo.Core.Departments

            'Get Api keys
            m_APIKey = AppCredentials.APIKey
            m_APISecret = AppCredentials.APISecret

            'Create new core
            ObjLoch = New ObsaTo.Core(m_APIKey, m_APISecret, 1, False, "")

            ' The testing route is applied before SetRoutingServer, which runs in every case.
            If gbTestingMode Then
                ObjLoch.RouteToTestingServer()
            End If
            ObjLoch.SetRoutingServer(False, gsApiServer)

            m_ErrDetails = ""


            ' On failure the error details filled in by the call are dropped, so callers must
            ' check for Nothing.
            If Not ObjLoch.GetGarviDexSettingsAndDepartments(sitecode, garvidexsettings, garvidexdepartments, m_ErrDetails) Then
                Return Nothing
            End If

            ' Settings and departments are merged into one clGarviDexSettings by
            ' ConvertToOldGarviDexFormat.
            Return ConvertToOldGarviDexFormat(garvidexsettings, garvidexdepartments)
        End Function

        Public Function ReadStaffForSite(ByVal Sitecode As String) As ObsaTo.Core.StaffList

            Dim retlist As ObsaTo.Core.StaffList = Nothing

            ' A False result returns Nothing rather than whatever retlist holds.
            If Not restModSportal.GetStaffList(Sitecode, retlist) Then
                Return Nothing
            End If

            Return retlist
        End Function

#End Region

    End Module

End Namespace
