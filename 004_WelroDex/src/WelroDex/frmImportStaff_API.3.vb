' Keeps the shared state and common helpers of a wizard form that imports staff records. Its
' fields track busy, validation and dirty flags, a file name, a site index, a row position and the
' grid's column headers, all loaded from resource strings. The constructors set up the form's
' controls, and one overload also takes a parallel-run flag and two settings objects. The two
' helpers pick the wizard step title and the user name the import runs under.
Imports WelroDex.clMasterRoster
Imports System.Web.Script.Serialization


Imports BridaTo.Cloud.Roster.APIClient

Namespace WelroDex
Partial Public Class frmImportStaff_API
    Inherits Form

    Dim _isBusy As Boolean = True
    Dim _currentFileName As String = ""
    Dim SiteIndex As Integer = -1
    Dim LookupKey As String = ""
    Dim _isValidated As Boolean = False
    Dim _isDirty As Boolean = False
    Dim _currentRow As Integer = 12

    'Cloud shit:
    Public RunningParallel As Boolean = False
    'Mappings For Data Grid

    Dim _columnHeaders() As String = {DirectCast(GetResourceItem(333072), String), StringTable.StringTable.GetMessageText(149172), StringTable.StringTable.GetMessageText(333084), DirectCast(GetResourceItem(333100), String), DirectCast(GetResourceItem(348330), String), StringTable.StringTable.GetMessageText(142402), StringTable.StringTable.GetMessageText(348352), StringTable.StringTable.GetMessageText(348404), StringTable.StringTable.GetMessageText(348418)}

    Dim PayGroupNames As List(Of String) = New List(Of String)

#Region "Common Code"

    ''' <summary>
    ''' For the new-look form built on this one, which sets the fields itself.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    Public Sub New(RunningParallel As Boolean, GarvidexSettings As clGarviDexSettings, Mappings As clGlobalSettings.MyobSettings)
        InitializeComponent()
        ' The parameters have the same names as the fields, so Me. is what makes these lines
        ' assign the fields.
        Me.RunningParallel = RunningParallel
        Me.GarvidexSettings = GarvidexSettings
        Me.Mappings = Mappings
    End Sub

    ''' <summary>
    ''' Picks one of four titles from two tests: whether a capture is in progress, then whether the
    ''' third wizard panel is visible. For example, with no capture and panel three hidden, it
    ''' returns message text 228192.
    ''' </summary>
    Private Function GetWizardStepTitle() As String
        Dim sTitle As String
        If AppSettings.ControlHelpers.CaptureInProgress Then
            If pnlWizardThree.Visible Then
                sTitle = DirectCast(GetResourceItem(335046), String)
            Else
                sTitle = DirectCast(GetResourceItem(229556), String)
            End If
        Else
            If pnlWizardThree.Visible Then
                sTitle = DirectCast(GetResourceItem(228914), String)
            Else
                sTitle = StringTable.StringTable.GetMessageText(228192)
            End If
        End If
        Return sTitle
    End Function

    Private Function GetCurrentUsername() As String
        Dim sUser As String
        ' LookupKey starts empty, so until something sets it, the session's user name is returned;
        ' any non-empty key takes precedence.
        If LookupKey <> "" Then
            sUser = LookupKey
        Else
            sUser = Cloud.Session.modSession.Username
        End If
        Return sUser
    End Function

#End Region

End Class
End Namespace
