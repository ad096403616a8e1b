' Holds the state of a staff import form: a position for each imported field, text values loaded
' from the string table, lookup lists for company files, boolean columns and rate columns, and the
' award groups passed in by the caller. Both constructors lead into one that stores the groups,
' the edit flag and both settings objects, then calls ResetSTA. ResetSTA blanks chosen company
' file entries in the global settings. PutBackSTA fills blank entries back in by site name, so
' calling it after ResetSTA refills entries whose site names match.
Imports WelroDex.StringResources2.StringTable

Namespace WelroDex
Partial Public Class frmImportMeridianStaff_API
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' This index and the column fields below start at -1, which no zero-based position can hold,
    ''' so they read as unset until assigned.
    ''' </summary>
    Dim LastMatchedIndex As Integer = -1
    Dim ImportOk As Boolean = False
    Private _errorMessages As List(Of String) = New List(Of String)
    Private ModeArgument As String = GetMessageText(138186)

    Private FlagIndex As Integer = -1
    Private SourceArgument As String = GetMessageText(245602)

    Private FileIndex As Integer = -1
    Private ExportArgument As String = GetMessageText(25432)

    Private SurnameColumn As Integer = -1
    Private ReportArgument As String = GetMessageText(29224)

    Private _captionText As String = GetMessageText(320602)

    Private FirstNameColumn As Integer = -1
    Private _footerText As String = GetMessageText(339202)

    Private GroupColumn As Integer = -1
    Private ImportArgument As String = GetMessageText(339242)

    Private HourlyRateColumn As Integer = -1
    Private _detailText As String = GetMessageText(339268)

    Private LocationCodeColumn As Integer = -1
    Private OutputArgument As String = GetMessageText(320686)

    Private TerminationDateColumn As Integer = -1
    Private _deptSwitch As String = GetMessageText(339302)

    Private EmployeeColumn As Integer = -1
    Private StaffArgument As String = GetMessageText(339322)

    Private BirthDateColumn As Integer = -1
    Private ArchiveArgument As String = GetMessageText(320662)

    Private StartDateColumn As Integer = -1
    Private _rateText As String = GetMessageText(333744)

    Private ExtraCodeOneColumn As Integer = -1
    Private _endDateSwitch As String = GetMessageText(333762)

    Private ExtraCodeTwoColumn As Integer = -1
    Private _outputSwitch As String = GetMessageText(339352)

    Private AlsatiaGroupColumn As Integer = -1
    Private LimitArgument As String = GetMessageText(339376)

    Private EmailColumn As Integer = -1
    Private DateArgument As String = GetMessageText(319360)

    Private PayGroupColumn As Integer = -1
    Private RegionArgument As String = GetMessageText(320756)

    Private PayLevelColumn As Integer = -1
    Private _endDateText As String = GetMessageText(277082)

    Private _endDateIndex As Integer = -1
    Private _rowName18 As String = GetMessageText(320722)

    Private GenderColumn As Integer = -1
    Private _rowName19 As String = GetMessageText(320738)

    Private SiteCompanyFiles As SortedList(Of String, String) = New SortedList(Of String, String)
    Private BooleanColumnNames As List(Of String) = New List(Of String)
    ''' <summary>
    ''' Each SortedList keeps its keys in sorted order and throws on Add of a key it already holds.
    ''' </summary>
    Private BooleanColumns As SortedList(Of String, Boolean) = New SortedList(Of String, Boolean)
    Private RateColumnNames As List(Of String) = New List(Of String)
    Private RateColumns As SortedList(Of String, Single) = New SortedList(Of String, Single)
    Private _awardGroups As SortedList(Of String, clGroups) = New SortedList(Of String, clGroups)
    Private _hasChanges As Boolean = False
    Private _importFileName As String = GetMessageText(339406)
    Private _canEditStaff As Boolean = False
    Private _softwareSettings As clGarviDexSettings = Nothing

    ''' <summary>
    ''' The staff import without pay groups to import.
    ''' </summary>
    Sub New(ByVal RunningParallel As Boolean, ByVal GarvidexSettings As clGarviDexSettings, Mappings As clGlobalSettings)
        ' Passes an empty group list so the form can run with no award groups; all other setup
        ' happens in the main constructor.
        Me.New(New SortedList(Of String, clGroups), RunningParallel, GarvidexSettings, Mappings)
    End Sub

    Sub New(ByVal AwardDetails As SortedList(Of String, clGroups), ByVal RunningParallel As Boolean, ByVal GarvidexSettings As clGarviDexSettings, Mappings As clGlobalSettings)

        InitializeComponent()

        ' The caller's list is stored by reference, so changes made through either reference
        ' appear in both.
        _awardGroups = AwardDetails
        _canEditStaff = RunningParallel
        _softwareSettings = GarvidexSettings
        _globalSettings = Mappings
        ' ResetSTA reads _globalSettings, so it runs last, after the mapping settings have been
        ' stored.
        ResetSTA()

    End Sub

    Sub ResetSTA()

        ' The loop does nothing when there are no company files; matching entries are changed in
        ' place on the settings object the caller passed in.
        For i = 0 To _globalSettings.MYOB.CompanyFiles.Count - 1

            If _globalSettings.MYOB.CompanyFiles(i).CompanyFile = GetMessageText(321150) Then
                _globalSettings.MYOB.CompanyFiles(i).CompanyFile = ""
            End If

            ' The second blanking applies only when the session user name equals the string table
            ' value, compared without regard to case through UCase.
            If UCase(WelroDex.Cloud.Session.modSession.Username) = UCase(GetMessageText(236252)) Then
                If _globalSettings.MYOB.CompanyFiles(i).CompanyFile = GetMessageText(321160) Then
                    _globalSettings.MYOB.CompanyFiles(i).CompanyFile = ""
                End If
            End If
        Next

    End Sub

    Sub PutBackSTA()

        For i = 0 To _globalSettings.MYOB.CompanyFiles.Count - 1
            ' Entries are restored by site name, not from a saved record: any entry with a blank
            ' company file and a matching site name gets the value, even one that was already
            ' blank before ResetSTA ran.
            If _globalSettings.MYOB.CompanyFiles(i).CompanyFile = "" Then
                If _globalSettings.MYOB.CompanyFiles(i).SiteName = GetMessageText(339434) Then
                    _globalSettings.MYOB.CompanyFiles(i).CompanyFile = GetMessageText(321150)
                End If
            End If
            ' This is the same user check as in ResetSTA, so the second value is restored only for
            ' that user.
            If UCase(WelroDex.Cloud.Session.modSession.Username) = UCase(GetMessageText(236252)) Then
                If _globalSettings.MYOB.CompanyFiles(i).CompanyFile = "" Then
                    If _globalSettings.MYOB.CompanyFiles(i).SiteName = GetMessageText(339454) Then
                        _globalSettings.MYOB.CompanyFiles(i).CompanyFile = GetMessageText(321160)
                    End If
                End If
            End If

        Next i

    End Sub

End Class
End Namespace
