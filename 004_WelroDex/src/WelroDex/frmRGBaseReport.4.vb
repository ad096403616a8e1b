' Holds a report form's shared state and properties, and persists each user's last-run selection
' values. Report identity lives in a clReportInfo object, while CurrentSelectionKey and
' PendingReportId back BaseReportId and BaseReportName. The ReportID and ReportTitle setters also
' push values to the label and caption through SetTitle. Selection values sit in ControlValues.
' WriteLastRunSettingsForUser serialises them to XML and then Base64 and stores one row per user
' and report name, and LoadLastRunSettingsForUser reverses that path. Each constructor runs
' InitializeComponent before binding GridActions to the report group's grid.
Imports C1.Win.C1FlexGrid

Namespace WelroDex
Partial Public Class frmRGBaseReport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Backing store for ReportID, ReportTitle, ShrinkToFit, LandScape, PrintLandScape and
    ''' ColumnsToRepeatOnOverflow. The clReportInfo constructor replaces this default instance with
    ''' the caller's object.
    ''' </summary>
    Private _reportInfo As clReportInfo = New clReportInfo
    Private Utilities As Utils = New Utils
    Public Loading As Boolean = False
    Public SelectionFilterChanged As Boolean = True
    ''' <summary>
    ''' Read from the session when the form is created. It only feeds a quoted value in
    ''' WriteLastRunSettingsForUser, while the stored rows are keyed by UserName.
    ''' </summary>
    Private ReportIdentifier As String = Cloud.Session.modSession.Username
    Private IsBusy As Boolean = False
    Private IsRestoring As Boolean = False
    ''' <summary>
    ''' When non-empty, a custom report is being loaded. It picks the saved preferences
    ''' LoadSavedControlValuesFromCustomReport applies, and it replaces ReportID as the row name for
    ''' last-run settings.
    ''' </summary>
    Public LoadCustomReportID As String = ""
    Public LastTabindex As Integer = 0
    Private DefaultVisualStyle As C1.Win.C1Command.VisualStyle = CType(3, C1.Win.C1Command.VisualStyle)
    Private _gridVisualStyle As C1.Win.C1Command.VisualStyle = CType(2, C1.Win.C1Command.VisualStyle)
    ''' <summary>
    ''' This whole list is what is serialised as the user's last-run settings.
    ''' LoadLastRunSettingsForUser replaces the instance rather than filling it.
    ''' </summary>
    Friend ControlValues As clUnSortedList(Of String, String) = New clUnSortedList(Of String, String)
    Private DefaultValues As clUnSortedList(Of String, String) = New clUnSortedList(Of String, String)
    Private IsDirty As Boolean = False
    Private CurrentSelectionKey As String = ""
    Private PendingReportId As String = ""
    ''' <summary>
    ''' Searched by LoadSavedControlValuesFromCustomReport for the entry whose CustomReportId equals
    ''' LoadCustomReportID.
    ''' </summary>
    Private CustomReports As clCustomReportsList = New clCustomReportsList
    Private PageBreakItems As List(Of Object) = New List(Of Object)
    Private IsExporting As Boolean = False

    Public Property ReportGrid As C1FlexGrid
        Get
            Return _ReportGroup.Grid
        End Get
        Set(value As C1FlexGrid)
            _ReportGroup.Grid = value
        End Set
    End Property

    Public Sub SetTitle()
        lblReportId.Text = ReportID
        Me.Text = ReportTitle
    End Sub

    Public Sub ShowProgress(Done As Long, Todo As Long, Optional TxtInfo As String = "")

        ReportProgress.Visible = True
        ReportProgress.Style = ProgressBarStyle.Continuous

        lblDesc.Text = TxtInfo
        lblProgress.Text = Done.ToString & " of " & Todo.ToString
        lblDesc.Left = lblProgress.Left - lblDesc.Width - 5
        ' Maximum is set before Value so that the new Value is checked against the new maximum,
        ' not the old one.
        ReportProgress.Maximum = CInt(Todo)
        ReportProgress.Value = CInt(Done)
        Application.DoEvents()
    End Sub

    ''' <remarks>
    ''' Base Valid Function. This will return true. However it has the ability to validate.
    ''' </remarks>
    Public Overridable Function ValidTabInfo(ByVal TabIndex As Integer) As Boolean
        Return True
    End Function


    Public Property CustomReportID() As String
        Get
            Return lblReportId.Text

        End Get
        Set(ByVal value As String)
            lblReportId.Text = value
        End Set
    End Property

    Public Property BaseReportId As String
        Get
            Return CurrentSelectionKey
        End Get
        Set(ByVal value As String)
            CurrentSelectionKey = value
        End Set
    End Property


    Public Property ReportID As String
        Get
            Return _reportInfo.ReportID

        End Get
        Set(ByVal value As String)
            _reportInfo.ReportID = value
            lblReportId.Text = value

            ' Only the first ReportID assigned becomes the selection key. Later assignments leave
            ' an existing key alone, so BaseReportId keeps the base report's id.
            If CurrentSelectionKey = "" Then
                CurrentSelectionKey = value
            End If

            SetTitle()

        End Set
    End Property

    Public Property ReportTitle As String
        Get
            Return _reportInfo.ReportTitle
        End Get
        Set(ByVal value As String)
            _reportInfo.ReportTitle = value

            ' While BaseReportName is empty, the first title assigned fills it.
            If PendingReportId = "" Then
                PendingReportId = value
            End If

            SetTitle()

        End Set

    End Property

    ''' <summary>
    ''' What is the name of this base report?
    ''' </summary>
    Public Property BaseReportName As String
        Get
            Return PendingReportId
        End Get
        Set(ByVal value As String)
            PendingReportId = value
        End Set
    End Property

    Public Property ShrinkToFit As Boolean
        Get
            Return _reportInfo.ShrinkToFit
        End Get
        Set(ByVal value As Boolean)
            _reportInfo.ShrinkToFit = value
            chkShrinkToFit.Checked = value
        End Set
    End Property


    ' ''' <summary>
    ' ''' A report can either be landscape or portrait. This variable is used to denote 
    ' '''  - the orientation dialog whilst the report is designed
    ' '''  - the orientation when exported to Pdf or some other format
    ' '''  - or the orientation when the report is printed
    ' ''' </summary>
    Public Property LandScape As Boolean
        Get
            Return _reportInfo.Landscape
        End Get
        Set(ByVal value As Boolean)
            _reportInfo.Landscape = value
            chkLandscape.Checked = value


        End Set
    End Property

    Public Property ColumnsToRepeatOnOverflow As Integer
        Get
            Return _reportInfo.ColsToRepeatonOverflow
        End Get
        Set(value As Integer)
            _reportInfo.ColsToRepeatonOverflow = value
        End Set
    End Property

    ''' <summary>
    ''' Uses the same Landscape field as LandScape, but leaves chkLandscape unchanged.
    ''' </summary>
    Public Property PrintLandScape As Boolean
        Get
            Return _reportInfo.Landscape
        End Get
        Set(ByVal value As Boolean)
            _reportInfo.Landscape = value

        End Set
    End Property

    ' The report forms are made with New() and set their title, ID and steps themselves.
    Sub New()
        InitializeComponent()

        Me.DoNewLook()

        ' The grid and its "grid" style exist only after InitializeComponent has run.
        GridActions = New clGRidActions(_ReportGroup.Grid, _ReportGroup.Styles("grid"))

    End Sub

    Sub New(ByVal ReportInfo As clReportInfo)
        InitializeComponent()

        Me.DoNewLook()
        ' References to critical objects
        _reportInfo = ReportInfo

        ' The connection to the grid object
        GridActions = New clGRidActions(_ReportGroup.Grid, _ReportGroup.Styles("grid"))

    End Sub

    Sub New(ByVal CustomReport As clCustomReportsList.clCustomReport)
        InitializeComponent()

        DoNewLook()

        ' The connection to the grid object
        GridActions = New clGRidActions(_ReportGroup.Grid, _ReportGroup.Styles("grid"))

        ' Order matters here. BaseReportId is set before ReportID, so the ReportID setter finds
        ' CurrentSelectionKey non-empty and keeps the base id instead of the custom id.
        LoadCustomReportID = CustomReport.CustomReportId
        BaseReportId = CustomReport.BaseReportId
        ReportID = CustomReport.CustomReportId
        BaseReportName = CustomReport.CustomReportName

    End Sub

    Public Sub SetTabs()
        C1TabControl.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Goes through the custom report information and loads any specifically saved prefeneces. 
    ''' </summary>
    ''' <remarks></remarks>
    Public Function LoadSavedControlValuesFromCustomReport() As Boolean
        ' Returns False when no custom id is set, no entry matches, the match has no saved
        ' preferences, or an exception is caught and discarded. It returns True only after
        ' SetValuesForControls has applied the preferences to this form.
        LoadSavedControlValuesFromCustomReport = False

        If LoadCustomReportID = "" Then
            Exit Function
        End If

        Try

            ' Only the first entry with a matching id counts, since either branch returns.
            For r As Integer = 0 To CustomReports.Count - 1
                If CustomReports(r).CustomReportId = LoadCustomReportID Then

                    If CustomReports(r).SelectionPreferences.Count > 0 Then
                        ' This has to be set on the base form.
                        ' The form can not load it because it does not hold a reference to layout form

                        Me.SetValuesForControls(Me, CustomReports(r).SelectionPreferences)
                        Return True

                    End If

                    Return False

                End If
            Next


        Catch ex As Exception

        End Try
    End Function

    Public Overloads Sub WriteLastRunSettingsForUser(Optional ByVal DeleteSavedSettings As Boolean = False)
        Dim LastRunQuery As String
        Dim QuotedUser As String
        Dim QuotedUserName As String
        Dim QuotedName As String
        Dim SavedCriteria As String
        Dim ReportCrit As String

        QuotedUser = Utilities.Squote(ReportIdentifier)
        QuotedUserName = Utilities.Squote(UserName)

        ' Custom and base reports get separate last-run rows, because a loaded custom id is used
        ' as the name in place of ReportID.
        If LoadCustomReportID <> "" Then
            QuotedName = Utilities.Squote(LoadCustomReportID)
        Else
            QuotedName = Utilities.Squote(ReportID)
        End If

        SavedCriteria = GenericXmlSerializer.SerializeObject(Of clUnSortedList(Of String, String))(ControlValues)
        ' If serialisation or Base64 conversion yields an empty string, nothing runs, including a
        ' requested delete.
        If SavedCriteria = "" Then
            Exit Sub
        End If

        ReportCrit = Utilities.StringToFromB64(SavedCriteria, "ToB64")
        If ReportCrit = "" Then
            Exit Sub
        End If
        ReportCrit = Utilities.Squote(ReportCrit)

        ' The delete and the insert go out as one command text, so each run replaces the previous
        ' row and leaves at most one per user and name. With DeleteSavedSettings True, only the
        ' delete runs.
        LastRunQuery = "DELETE FROM tblUserLastRunSettings WHERE Name = " & QuotedName & " AND LoggedInUser = " & QuotedUserName

        ' Basically, if this is set the last run settings are deleted - not set
        If DeleteSavedSettings = False Then
            LastRunQuery = LastRunQuery & " INSERT INTO tblUserLastRunSettings (LoggedInUser,Name,Criteria) VALUES (" & QuotedUserName & "," & QuotedName & "," & ReportCrit & ")"
        End If

        Run_DramerexSqlCmd(LastRunQuery)

    End Sub


    Public Sub LoadLastRunSettingsForUser()
        Dim Qry As String = ""
        Dim dt As DataTable = Nothing
        Dim pf As String = ""

        Qry = " SELECT Criteria FROM tblUserLastRunSettings"
        Qry = Qry & " WHERE LoggedInUser = " & Utilities.Squote(UserName)

        ' ToUpper does not affect the empty check. A non-empty custom id is matched in upper case.
        If LoadCustomReportID.ToUpper() = "" Then
            Qry = Qry & " AND Name = " & Utilities.Squote(ReportID)
        Else
            Qry = Qry & " AND Name = " & Utilities.Squote(LoadCustomReportID.ToUpper())
        End If

        dt = modSportal.Get_SportalTable(Qry)
        If Not IsNothing(dt) Then
            If dt.Rows.Count > 0 Then
                ' We only have the ability for one per user per report. 
                pf = CStr(dt.Rows(0)("Criteria"))
                ' An empty Criteria leaves ControlValues as it was. Otherwise the Base64 text is
                ' decoded back to XML and deserialised into a new list.
                If pf <> "" Then
                    Dim df As String = Utilities.StringToFromB64(pf, "FromB64")
                    ControlValues = GenericXmlSerializer.DeserializeObject(Of clUnSortedList(Of String, String))(df)
                End If
            End If
        End If
    End Sub

End Class
End Namespace
