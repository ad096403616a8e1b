' Holds helper types for the staff edit form. HoursTotal keeps fourteen daily amounts as hours,
' converts them back to minutes, and totals one or two weeks depending on the shared fortnightly
' timesheet setting. SiteDetail resolves which site's payroll a site falls under.
Namespace WelroDex
Partial Public Class frmStaffEdit_API
    Inherits Form

    Private Class HoursTotal
        Public DailyHours As Single()

        ''' <summary>
        ''' Takes the 14 daily amounts in minutes, as the staff record and the manual hours dialog
        ''' hold them, and keeps them in hours: 450 gives 7.5.
        ''' </summary>
        Public Sub New(ByVal DailyMinutes As Single())
            ' The array has indices 0 to 13, so DailyMinutes must have at least 14 elements or the
            ' loop throws.
            ReDim DailyHours(13)
            Dim i As Integer
            For i = 0 To 13
                DailyHours(i) = DailyMinutes(i) / 60
            Next
        End Sub

        ''' <summary>
        ''' This reverses the constructor, so 7.5 hours gives back 450 minutes and edited hours can
        ''' be stored as minutes again.
        ''' </summary>
        Public Function GetDailyMinutes() As Single()
            Dim minutes(13) As Single
            Dim i As Integer
            For i = 0 To 13
                minutes(i) = DailyHours(i) * 60
            Next
            Return minutes
        End Function

        Public Function TotalHours() As Single
            Dim total As Single = 0
            ' Only days 0 to 6 count unless the timesheet is fortnightly. For example, 7.5 hours
            ' on each of seven days totals 52.5, and the second week is ignored.
            Dim lastDay As Integer = If(_comodFiles.GarviDex.FortnightlyTimesheet, 13, 6)
            Dim i As Integer
            For i = 0 To lastDay
                total += DailyHours(i)
            Next
            Return total
        End Function
    End Class

    <Serializable()>
    Protected Class SiteDetail
        Public SiteName As String
        Public SeparatePayrollForMainSite As String
        Public ReadOnly Property MainSiteName() As String
            Get
                ' In VB, Nothing also equals "", so a missing separate payroll site makes the site
                ' its own main site.
                If SeparatePayrollForMainSite = "" Then
                    Return SiteName
                Else
                    Return SeparatePayrollForMainSite
                End If
            End Get
        End Property

        Sub New(ByVal SiteName As String, ByVal SeparatePayrollForMainSite As String)
            Me.SiteName = SiteName
            Me.SeparatePayrollForMainSite = SeparatePayrollForMainSite
        End Sub
    End Class


#Region "Roles"

    Public Class CustomComboBoxItem
        Inherits ComboBox
        Public QCode As String
        Public QName As String
        ''' <summary>
        ''' Lists and combo boxes show QName as the item's text, and QCode rides along with it.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return QName
        End Function
        Public Sub New()
            MyBase.New()

        End Sub
    End Class

#End Region

End Class
End Namespace
