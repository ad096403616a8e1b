' Sets up the SMS send form by filling the roster-week and publish-day combo boxes and holding the
' choices used when sending. The constructor runs InitialiseforNewLook only outside capture mode
' and design mode, then shows or hides the publish-date controls from the single-day setting.
' InitialiseforNewLook builds week and day lists either from a supplied start date or from saved
' roster file dates. NormaliseIntegerText strips set tokens from text and keeps it only if it
' parses as a non-zero integer.
Imports System
Imports System.Linq
Imports System.Web
Imports System.Net.Mail

Namespace WelroDex
Partial Public Class frmSMSSend
    Inherits System.Windows.Forms.Form

    Private _isLoading As Boolean = False
    Public SendMessageInsteadOfRoster As Boolean = False
    Public PublishedDepartments As New List(Of String)
    Public PublishedStaff As New List(Of String)
    Public StaffByMobile As New SortedList(Of String, String)

    ''' <summary>
    ''' ForDate defaults to 1/1/1900, which InitialiseforNewLook treats as no date supplied.
    ''' </summary>
    Public Sub New(ByVal SendMessageInsteadOfRoster As Boolean, Optional ByVal ForDate As Date = #1/1/1900#)
        InitializeComponent()
        If Not AppSettings.ControlHelpers.CaptureInProgress Then
            If Not Me.DesignMode Then
                InitialiseforNewLook(SendMessageInsteadOfRoster, ForDate)
            End If
        End If
        ' These run on every path, so the publish-date controls follow the single-day setting even
        ' when initialisation was skipped.
        cboPublishDate.Visible = _comodFiles.GarviDex.Custom.singleDaySMSPublishing
        lblPublishDate.Visible = _comodFiles.GarviDex.Custom.singleDaySMSPublishing
    End Sub

    Public Sub InitialiseforNewLook(ByVal SendMessageInsteadOfRoster As Boolean, Optional ByVal ForDate As Date = #1/1/1900#)
        Me.SendMessageInsteadOfRoster = SendMessageInsteadOfRoster
        LoadDepts()
        If AppSettings.ControlHelpers.CaptureInProgress Then
            If SendMessageInsteadOfRoster Then
                Exit Sub
            End If
            ' With no real date there is nothing to list, so a message is shown and the form
            ' closes.
            If ForDate = #1/1/1900# Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(745580), MsgBoxStyle.OkOnly, Nothing)
                Me.Close()
                Exit Sub
            End If
            ' The fortnightly case adds ForDate plus 7 days before ForDate, so index 0 selects the
            ' later week; publish days cover ForDate through ForDate plus 6.
            If _comodFiles.GarviDex.FortnightlyRoster Then
                cboRoster.Items.Add(Format(ForDate.AddDays(7), StringTable.StringTable.GetMessageText(688938)))
                For o As Integer = 0 To 6
                    cboPublishDate.Items.Add(Format(ForDate.AddDays(o), StringTable.StringTable.GetMessageText(688938)))
                Next
            End If
            cboRoster.Items.Add(Format(ForDate, GetResourceObject(688938)))
            If cboRoster.Items.Count > 0 Then
                cboRoster.SelectedIndex = 0
            End If
            If Not _comodFiles.GarviDex.FortnightlyRoster Then
                For q As Integer = 0 To 6
                    cboPublishDate.Items.Add(Format(ForDate.AddDays(q), StringTable.StringTable.GetMessageText(688938)))
                Next
            End If
            If cboPublishDate.Items.Count > 0 Then
                cboPublishDate.SelectedIndex = 0
            End If
        Else
            If SendMessageInsteadOfRoster Then
                Exit Sub
            End If
            ' Outside capture mode the weeks come from saved roster files instead of ForDate.
            Dim rosterDates As List(Of String) = _comodMain.GetRosterFileDates(Me, App.RosterHelpers.RosterDate, App.RosterHelpers.IsLocked, False, True, True, Cloud.Session.modSession.enumStatus.All, True, False, Nothing)
            For i As Integer = 0 To rosterDates.Count - 1
                cboRoster.Items.Add(rosterDates(i))
            Next
            If _comodFiles.GarviDex.Custom.singleDaySMSPublishing Then
                ' The handler is detached so that selecting index 0 below does not fire it before
                ' the publish days exist; it is attached again after they are filled.
                RemoveHandler cboRoster.SelectedIndexChanged, AddressOf cboRoster_SelectedIndexChanged
            End If
            If cboRoster.Items.Count > 0 Then
                cboRoster.SelectedIndex = 0
            End If
            If _comodFiles.GarviDex.Custom.singleDaySMSPublishing Then
                If cboRoster.Items.Count > 0 Then
                    ' The selected roster text is parsed as the week's first day;
                    ' Convert.ToDateTime throws if that text is not a date.
                    Dim weekStart As Date = Convert.ToDateTime(cboRoster.Text)
                    For m As Integer = 0 To 6
                        cboPublishDate.Items.Add(Format(weekStart.AddDays(m), GetResourceObject(688938)))
                    Next
                End If
                If _comodFiles.GarviDex.Custom.singleDaySMSPublishing Then
                    AddHandler cboRoster.SelectedIndexChanged, AddressOf cboRoster_SelectedIndexChanged
                End If
                If cboPublishDate.Items.Count > 0 Then
                    cboPublishDate.SelectedIndex = 0
                End If
            Else
                If cboRoster.Items.Count > 0 Then
                    cboRoster.SelectedIndex = 0
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the cleaned text, not the parsed number, or an empty string for Nothing, zero or
    ''' anything that fails to parse.
    ''' </summary>
    Private Function NormaliseIntegerText(ByVal value As String) As String
        If value Is Nothing Then
            Return ""
        End If
        Dim cleaned As String = value.Replace(CStr(GetResourceObject(25248)), "").Replace(StringTable.StringTable.GetMessageText(16838), "").Replace(StringTable.StringTable.GetMessageText(16844), "").Replace(CStr(GetResourceObject(4832)), "").Trim()
        Dim number As Integer = 0
        Try
            ' CLng then CInt throws on non-numeric text or values beyond Integer range, for
            ' example "abc" or "3000000000"; the catch leaves number at 0, so both return an empty
            ' string.
            number = CInt(CLng(cleaned))
        Catch ex As Exception
        End Try
        If number = 0 Then
            Return ""
        End If
        Return cleaned
    End Function
End Class
End Namespace
