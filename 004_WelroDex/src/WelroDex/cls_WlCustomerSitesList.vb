' Extends the base customer-site record with a site code that is stored lower-case and a reader
' that pulls the first timesheet start date out of the site's JSON settings. The constructor
' passes every argument straight to the base class. Any missing or unreadable date comes back as
' Date.MinValue rather than as an error.
Imports WelroDex.WlCore

Namespace WelroDex
Public Class cls_WlCustomerSitesList : Inherits cls_v2_WlCustomerSitesList
    Public Property SiteCode As String
        Get
            Return CStr(MyBase.Sitecode)
        End Get
        Set(value As String)
            ' Codes are stored lower-case whatever case the caller uses; a Nothing value fails at
            ' ToLower before the base property is set.
            MyBase.Sitecode = value.ToLower
        End Set
    End Property

    Public Sub New(ByVal SqlC As SqlClient.SqlConnection, Optional ByVal AltDBName As String = "", Optional ByVal AltTableName As String = "", Optional ByVal SupressErrors As Boolean = False)
        MyBase.New(SqlC, AltDBName, AltTableName, SupressErrors)
    End Sub

    Public Function StartDateOfFirstTimeSheet() As Date
        Dim result As String = ""
        Dim settings As String = CStr((New Utils).DBValue(SiteSettingsAsJSON))
        If settings = "" Then
            Return Date.MinValue
        End If
        Dim JSON As New Web.Script.Serialization.JavaScriptSerializer()

        ' This is a plain substring test, so the key name anywhere in the text, even inside a
        ' value, takes this branch.
        If settings.Contains("TimeSheetStartDate") Then
            Dim ss As Object = JSON.DeserializeObject(settings)
            Try
                result = Format(ss("TimeSheetStartDate"), DefaultFormatDate)
                Dim startDate As Date = CDate(ss("TimeSheetStartDate"))
                ' ToLocalTime treats an Unspecified date as UTC, and the date-only format then
                ' drops the time, so the day can shift by the local offset.
                startDate = startDate.ToLocalTime()
                result = Format(startDate, DefaultFormatDate)
            Catch ex As Exception

            End Try
        Else
            Dim parsed As Object = JSON.DeserializeObject(settings)
            Return Date.MinValue
        End If

        ' Errors above are swallowed, so result keeps the last Format that succeeded; it is empty
        ' only if neither did.
        If result = "" Then
            Return Date.MinValue
        End If
        Return CDate(result)
    End Function

    ''' <summary>Reads the record of one customer site by its code; False when there is none.</summary>
    Public Function ReadCustomerSite(ByVal SiteCode As String) As Boolean
        Return DoRead(SiteCode)
    End Function

    ''' <summary>
    ''' The date-only form the first timesheet date is written in and read back from; ISO order,
    ''' so CDate reads it back the same under any regional setting.
    ''' </summary>
    Private Const DefaultFormatDate As String = "yyyy-MM-dd"
    ''' <summary>
    ''' Plain holder of public fields with no logic of its own.
    ''' </summary>
    Public Class cls_LateClockSettings
        Public CheckClockIn As Boolean
        Public ClockInMinutesDiff As Integer
        Public CheckClockOut As Boolean
        Public ClockOutMinutesDiff As Integer
        Public EmailAlertsTo As String
        Public PushAlertsTo As String
    End Class

End Class
End Namespace
