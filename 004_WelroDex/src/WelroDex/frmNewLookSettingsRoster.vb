' Builds a settings form with a section selector of seven named sections, then shows the panel
' whose section name matches the selector's current value and hides the rest. It also decides
' whether the signed-in user may change central shift settings: by username prefix, by membership
' in a list built from string-table entries, or by system engineer access. The constructor fills
' the selector before the visibility pass, because each panel compares its name against the
' selector's value.
Imports System.Net.Mail
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Chart
Imports System.Data.SqlClient
Imports System.Security.Cryptography
Imports System.Data.Common
Imports ObsaTo.WGErrorLogging
Imports WelroDex.Cloud.Data
Imports WelroDex.Cloud.Class
Imports WelroDex.Cloud.Session.modSession

Namespace WelroDex
Partial Public Class frmNewLookSettingsRoster
    Inherits System.Windows.Forms.Form

    Private _footerText As String = ""

    Public Function IsChecmCentralshiftChange() As Boolean
        Dim hasAccessTo As Boolean = False
        ' The list starts with four fixed names and is extended below before any lookup.
        Dim specialFullAccessUsers As List(Of String) = New String() {StringTable.StringTable.GetMessageText(945694), StringTable.StringTable.GetMessageText(945714), CStr(ResolveResourceText(945734)), StringTable.StringTable.GetMessageText(945754)}.ToList
        ' This entry holds more names separated by tildes, so one text value can grant access to
        ' many users.
        Dim centralShiftChangeAsList As List(Of String) = StringTable.StringTable.GetMessageText(945774).Split("~"c).ToList

        specialFullAccessUsers.AddRange(centralShiftChangeAsList)
        specialFullAccessUsers.Add(CStr(ResolveResourceText(946046)))

        ' Either of these two prefixes grants access outright, without the list or engineer
        ' checks.
        If Username.StartsWith(StringTable.StringTable.GetMessageText(178244)) OrElse Username.StartsWith(CStr(ResolveResourceText(178256))) Then
            hasAccessTo = True
        Else
            ' Contains needs an exact, case-sensitive match, unlike the prefix test beside it.
            hasAccessTo = specialFullAccessUsers.Contains(Username) OrElse Username.StartsWith(CStr(ResolveResourceText(25222))) OrElse IsSystemEngineerAccess(_comodFiles.Access)
        End If

        Return hasAccessTo
    End Function


    Public Sub New()
        InitializeComponent()

        Dim sectionNames As New List(Of String)
        sectionNames.Add(CStr(ResolveResourceText(946066)))
        sectionNames.Add(CStr(ResolveResourceText(946090)))
        sectionNames.Add(StringTable.StringTable.GetMessageText(946108))
        sectionNames.Add(CStr(ResolveResourceText(946128)))
        sectionNames.Add(CStr(ResolveResourceText(946164)))
        sectionNames.Add(CStr(ResolveResourceText(946198)))
        sectionNames.Add(CStr(ResolveResourceText(321170)))
        nssMain.SetItems(sectionNames)

        ApplyStoredOptions()
    End Sub

    Private Sub ApplyStoredOptions()
        ' Each panel is shown only while the selector's value equals its section text, so a panel
        ' whose text differs stays hidden.
        GetPublishingPanel(Me).Visible = (nssMain(False) = CStr(ResolveResourceText(946066)))
        GetBudgetingList(Me).Visible = (nssMain(False) = StringTable.StringTable.GetMessageText(946090))
        GetRoster(Me).Visible = (nssMain(False) = CStr(ResolveResourceText(946108)))
        GetCompactRoster(Me).Visible = (nssMain(False) = CStr(ResolveResourceText(946128)))
        nlpHeadersFooters.Visible = (nssMain(False) = StringTable.StringTable.GetMessageText(946164))
        GetOtherPanel(Me).Visible = (nssMain(False) = CStr(ResolveResourceText(321170)))
        GetShiftchangeConfirmationList(Me).Visible = (nssMain(False) = CStr(ResolveResourceText(946198)))
    End Sub


    'NEW LOOK

End Class
End Namespace
