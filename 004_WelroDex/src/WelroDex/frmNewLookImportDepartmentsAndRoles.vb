' Picks a site when the form loads, loads departments or user settings for that site, and then
' runs the import that matches the configured payroll format. With a single site, that site is
' chosen directly; otherwise a site-selection dialog is shown, and cancelling it closes the form
' before anything is read. The ByDepartment flag sets both the title text and which data is read
' before the import. The parameterised constructor stores the settings and mappings that Load and
' the import routines then use.
Option Strict On
Namespace WelroDex
Partial Public Class frmNewLookImportDepartmentsAndRoles
    Inherits System.Windows.Forms.Form

#Region "Properties Etc"
    ''' <summary>
    ''' A value of -1 means no site has been chosen yet; Load sets it to 0 when there is one site,
    ''' or to the index the dialog returns.
    ''' </summary>
    Dim SiteIndex As Integer = -1
    Dim _selectedSiteName As String = ""

    ''' <summary>
    ''' Set from ByDepartment. True gives one title text and reads departments; False gives another
    ''' and reads user settings for the selected site.
    ''' </summary>
    Dim IncludeRoles As Boolean = True
    Dim OverwriteExisting As Boolean = False

#End Region

    Public Sub New()
        InitializeComponent()

    End Sub

    Public Sub New(ByVal ByDepartment As Boolean, ByVal RunningParallel As Boolean, ByVal GarvidexSettings As clGarviDexSettings, ByVal Mappings As clGlobalSettings.MyobSettings)
        InitializeComponent()

        IncludeRoles = ByDepartment
        OverwriteExisting = RunningParallel

        AppSettings = GarvidexSettings

        _myobSettings = Mappings

    End Sub

    Private Sub OnFormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim clDepts As List(Of frmSelectSite.clSite)
        Dim blnIsBureau As Boolean

        SetTitleBarText(GetTitleBar(Me), If(IncludeRoles, GetLocalisedString(871472), StringResources2.StringTable.GetMessageText(871570)))

        If (AppSettings.Sites.Count = 1) Then

            SiteIndex = 0

            _selectedSiteName = AppSettings.Sites(SiteIndex).SiteName

            ' A site whose name equals message 25274 is swapped for the session username, so that
            ' later reads use that name instead.
            If (_selectedSiteName = StringResources2.StringTable.GetMessageText(25274)) Then
                _selectedSiteName = WelroDex.Cloud.Session.modSession.Username
            End If

        Else

            clDepts = New List(Of frmSelectSite.clSite)

            For intIndex As Integer = 0 To AppSettings.Sites.Count - 1
                ' Both site lists are read by the same index, so GarviDex.Sites must hold at least
                ' as many entries as AppSettings.Sites, in the same order.
                clDepts.Add(New frmSelectSite.clSite(AppSettings.Sites(intIndex).FullSiteName, intIndex, _comodFiles.GarviDex.Sites(intIndex).SiteName))
            Next

            Dim frm As New frmSelectSite(clDepts)

            frm.ShowDialog(Me)

            ' Cancelling closes the form and exits before any settings are read or any import
            ' runs.
            If (frm.retCancelled) Then
                Me.Close()
                Exit Sub
            End If

            SiteIndex = frm.retIndex

            _selectedSiteName = AppSettings.Sites(SiteIndex).SiteName

            If (_selectedSiteName = StringResources2.StringTable.GetMessageText(25274)) Then
                _selectedSiteName = WelroDex.Cloud.Session.modSession.Username
            End If

        End If

        If (IncludeRoles) Then

            _comodSerialise.ReadDepartments(Me, False, True, True)

        Else

            ' Bureau mode applies only when both bureau flags are true, and it is passed on to the
            ' user-settings read.
            blnIsBureau = (AppSettings.CentralisedPayrollBureau AndAlso AppSettings.ThisLocationIsPayrollBureau)

            _comodSerialise.ReadUserSettingsAPI2_0(Nothing, _selectedSiteName, _userSettings, _centralUserSettings, True, blnIsBureau)

        End If

        Using waiting As New AppSettings.ControlHelpers.WaitingOverlay(Me)

            ' Formats not listed here run no import, but the waiting overlay is still created and
            ' disposed.
            Select Case AppSettings.PayrollFormat

                Case modEnums.enmPayrollFormat.VIEWPOINT
                    ImportFromViewpoint()

                Case modEnums.enmPayrollFormat.RECKON_HOSTED, modEnums.enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                    ImportFromReckonHosted()

                Case modEnums.enmPayrollFormat.QUICKBOOKS
                    ImportFromQuickBooks()

                Case modEnums.enmPayrollFormat.MYOB_ADVANCED_API
                    ImportMyobJobs()

                Case modEnums.enmPayrollFormat.XERO_WEB_AUTH_ONCE, modEnums.enmPayrollFormat.XERO_API
                    ImportXeroDepartments()

            End Select

        End Using

    End Sub

End Class
End Namespace
