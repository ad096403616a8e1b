Namespace WelroDex
Partial Public Class clStaffExt

    ''' <summary>
    ''' Shift Templates for Rapid Rostering
    ''' </summary>
    <Serializable>
    Public Class clShiftTemplate

        Public TemplateWeekNumber As Integer
        Public Days As New List(Of clDay)

        ''' <summary>
        ''' Display Template In order (Starting from this date index)
        ''' </summary>
        Default Public ReadOnly Property DisplayDays(ByVal StartingDateIndex As Integer) As List(Of clDay)
            Get
                ' Builds a new list rotated to start at StartingDateIndex, e.g. 3 gives days
                ' 3,4,5,6,0,1,2. The clDay objects are shared with Days, not copied.
                Dim x As New List(Of clDay)
                ' Assumes Days holds at least seven entries (0 to 6) and StartingDateIndex is 0 to
                ' 6; otherwise indexing Days throws.
                For t = StartingDateIndex To 6
                    x.Add(Days(t))
                Next
                For t = 0 To StartingDateIndex - 1
                    x.Add(Days(t))
                Next
                Return x
            End Get
        End Property

        Public Sub New()
        End Sub

        Public Sub New(ByVal TemplateWeekNumber As Integer, ByVal Days As List(Of clDay))
            Me.TemplateWeekNumber = TemplateWeekNumber
            ' Keeps the caller's list itself, so later changes to that list show up in this
            ' template.
            Me.Days = Days
        End Sub
    End Class

    ''' <summary>
    ''' Staff Qualifications
    ''' </summary>
    <Serializable>
    Public Class clEmployeeQualifications
        Public QualificationCode As String
        Public QualificationAttained As Date
        Public QualificationExpire As Date
    End Class

    ''' <summary>
    ''' Define a period within a day, where staff need to be filled during that time
    ''' </summary>
    <Serializable>
    Public Class clSplit
        Public Span As clPeriod
        Public Role As String
        Public Department As String
    End Class

    ''' <summary>
    ''' Defines what a day is used for (and allocated shifts (to staff or otherwise))
    ''' </summary>
    <Serializable>
    Public Class clDay
        ''' <summary>
        ''' Day counting from scheduling page (not 100% correct, further down day will roll into scheduling page next day)
        ''' </summary>
        ''' <remarks></remarks>
        Public DayIndex As Integer
        ''' <summary>
        ''' Periods where this day has splits
        ''' </summary>
        ''' <remarks></remarks>
        Public Splits As New List(Of clSplit)
    End Class

    Partial Public Class clNonPayroll

        Partial Public Class clFlareSettings

            Public SiteCode As String = ""
            Public FlareID As Long = 0 '' This is FlareID
            ''' <summary>
            ''' New settings default to not onboarding until set otherwise.
            ''' </summary>
            Public Onboarding As modEnums.enmOnboardingStatus = modEnums.enmOnboardingStatus.DO_NOT_ONBOARD

        End Class
    End Class

End Class
End Namespace
