' A dialog that lets the user pick a site, reads that site's optional allowance settings, and
' turns checked grid rows into new optional allowance entries that are written back. Load sets
' CurrentUser, reads the settings and, for the VIEWPOINT payroll format only, fills the grid from
' records fetched from the payroll system. Done reads the settings again before adding entries, so
' the additions go onto the stored values before the write. The check-all box and the grid's check
' column keep each other in step.
Imports ObsaTo.Core

Namespace WelroDex
Public Class frmNewLookImportOptAllow

    ''' <summary>
    ''' Receives the new entries in its OptAllow list; it is also used to skip names that already
    ''' exist, both when the grid is filled and when rows are created.
    ''' </summary>
    Private AllOptAllow As UserSettings
    Private DefaultOptAllow As UserSettings

    ''' <summary>
    ''' The chosen site's name, or the session username when the site name equals message text
    ''' 25274; used as the key for reading and writing the settings.
    ''' </summary>
    Private CurrentUser As String


    Private Sub nbtCancel_Click(sender As Object, e As EventArgs) Handles nbtCancel.Click
        ' Returning No lets the caller tell a cancel apart from Done, which returns Yes.
        Me.DialogResult = Windows.Forms.DialogResult.No
        Me.Close()
    End Sub

    ''' <summary>
    ''' Column 0 of each row holds the check state and column 1 holds the name. If a checked name is
    ''' already present, a message is shown and the loop stops, but entries added for earlier rows
    ''' stay in the list and nbtDone still writes them.
    ''' </summary>
    Private Sub CreateOptionalAllowanceSetups()
        Dim allot As String
        Dim row As Integer

        For row = 0 To uctGridImport.usrRows.Count - 1
            If CBool(uctGridImport(0, row).Value) Then
                allot = CStr(uctGridImport(1, row).Value)

                If UserSettingsUtilsv2_0._OptAllowance.modAPIOptAllowance.IndexOf(AllOptAllow, allot) <> -1 Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, allot & StringTable.StringTable.GetMessageText(872074), MsgBoxStyle.OkOnly, Nothing)
                    Exit Sub
                End If

                ' Under VIEWPOINT each name makes two entries grouped under that name: a number
                ' input named as the name and a yes/no entry named with a suffix added. Other
                ' formats make one ungrouped number input entry.
                Select Case _comodFiles.GarviDex.PayrollFormat
                    Case modEnums.enmPayrollFormat.VIEWPOINT
                        CreateOptionalAllowance(allot, True, allot)
                        CreateOptionalAllowance(allot & StringTable.StringTable.GetMessageText(872246), True, allot, AllowancePromptType.Yes_Or_No)
                    Case Else
                        CreateOptionalAllowance(allot)
                End Select

            End If
        Next

    End Sub


    ''' <summary>
    ''' The new entry is enabled, shown to all and not required, and runs for one year from the
    ''' moment of the call. Grouping is set only when prmAddGrouping is True.
    ''' </summary>
    Private Sub CreateOptionalAllowance(role As String, Optional ByVal prmAddGrouping As Boolean = False, Optional ByVal prmGrouping As String = "", Optional ByVal ptype As AllowancePromptType = AllowancePromptType.Number_Input)
        Dim ot As OptAllowance

        ot = New OptAllowance

        ot.Role = role
        ot.EffFrom = Now
        ot.EffTo = Now.AddYears(1)
        ot.Show = AllowanceVisibility.Yes_All
        ot.InputReqd = False

        ot.Enabled = True
        ot.Ptype = ptype

        If prmAddGrouping Then
            ot.Grouping = prmGrouping
        End If

        AllOptAllow.OptAllow.Add(ot)

    End Sub


    Private Sub nbtDone_Click(sender As Object, e As EventArgs) Handles nbtDone.Click
        Dim x As Integer
        Dim y As Integer

        ' An empty grid closes with Yes and nothing is written.
        If uctGridImport.usrRows.Count <= 0 Then
            Me.DialogResult = Windows.Forms.DialogResult.Yes
            Me.Close()
            Exit Sub
        End If

        For y = 0 To uctGridImport.usrRows.Count - 1
            If uctGridImport(0, y).Value = True Then
                x = True
                Exit For
            End If
        Next

        If x = False Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(872258), MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' If this read fails, the dialog stays open and nothing is added or written.
        If Not _comodSerialise.ReadUserSettingsAPI2_0(Me, CurrentUser, DefaultOptAllow, AllOptAllow, True, GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau) Then
            Exit Sub
        End If

        CreateOptionalAllowanceSetups()

        UserSettingsUtilsv2_0.modAPIUserSettingsv2_0.Write(Me, CurrentUser, DefaultOptAllow, AllOptAllow, True)

        Me.DialogResult = Windows.Forms.DialogResult.Yes
        Me.Close()

    End Sub

    Private Sub frmNewLookImportOptAllow_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim x As Integer

        Dim selSite As frmSelectSite
        Dim Dispositions As Collections.Generic.List(Of frmSelectSite.clSite)

        Dim vpy As Integer = 0

        ' With exactly one site, index 0 is used and no picker is shown.
        If GarviDex.Sites.Count <> 1 Then

            Dispositions = New Collections.Generic.List(Of frmSelectSite.clSite)

            For x = 0 To GarviDex.Sites.Count - 1
                Dispositions.Add(New frmSelectSite.clSite(GarviDex.Sites(x).FullSiteName, x, GarviDex.Sites(x).SiteName))
            Next

            selSite = New frmSelectSite(Dispositions)


            selSite.ShowDialog(Me)

            ' Cancelling the picker closes the form before any settings are read.
            If selSite.retCancelled Then
                Me.Close()
                Exit Sub
            End If

            vpy = selSite.retIndex


        End If

        Me.CurrentUser = GarviDex.Sites(vpy).SiteName

        If Me.CurrentUser = StringTable.StringTable.GetMessageText(25274) Then
            Me.CurrentUser = Cloud.Session.modSession.Username
        End If

        ' The result of this read is not checked, unlike the read in nbtDone.
        _comodSerialise.ReadUserSettingsAPI2_0(Nothing, CurrentUser, DefaultOptAllow, AllOptAllow, True, GarviDex.CentralisedPayrollBureau AndAlso GarviDex.ThisLocationIsPayrollBureau)

        ' The overlay is disposed when the Using block ends, even if the load throws.
        Using waiting As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            Select Case GarviDex.PayrollFormat
                Case modEnums.enmPayrollFormat.VIEWPOINT
                    LoadExternalAllowances()
            End Select
        End Using

        uctGridImport.usrSort(1, SortOrder.Ascending, -1)

    End Sub

    ''' <summary>
    ''' Only changes with Direction 0 are handled. The check-all box is set to checked only when
    ''' every row is checked. Its handler is detached while it is set, so the update does not
    ''' rewrite every row.
    ''' </summary>
    Private Sub uctGridImport_usrCellValueChanged(ByVal Direction As Integer, ByVal RowIndex As Integer, ByVal ColName As String, ByVal Val As String, ByRef pcancel As Boolean) Handles uctGridImport.usrCellValueChanged
        If Direction <> 0 Then Exit Sub

        If uctGridImport.usrRows.Count <= 0 Then Exit Sub

        Dim checksuccess As Boolean

        RemoveHandler nlchkCheckUncheckAll.CheckedChanged, AddressOf nlchkCheckUncheckAll_CheckedChanged

        checksuccess = True

        For x As Integer = 0 To uctGridImport.usrRows.Count - 1
            If uctGridImport(0, x).Value = False Then
                checksuccess = False
                Exit For
            End If
        Next

        nlchkCheckUncheckAll.Checked = checksuccess

        AddHandler nlchkCheckUncheckAll.CheckedChanged, AddressOf nlchkCheckUncheckAll_CheckedChanged

    End Sub

    ''' <summary>
    ''' Copies the box's state into the check column of every row.
    ''' </summary>
    Private Sub nlchkCheckUncheckAll_CheckedChanged(sender As Object, e As EventArgs) Handles nlchkCheckUncheckAll.CheckedChanged
        Dim pos As Integer
        Dim fpos As Integer

        fpos = uctGridImport.usrRows.Count() - 1

        For pos = 0 To fpos
            uctGridImport(0, pos).Value = nlchkCheckUncheckAll.Checked
        Next

    End Sub


    Private Sub frmNewLookImportOptAllow_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ColorImaging.UiHelpers.IsRunningInDesigner(Me)
    End Sub


    Private Sub LoadExternalAllowances()
        Dim st As String
        Dim un As String
        Dim pw As String
        Dim pod_un As String
        Dim pod_pw As String
        Dim m As clGlobalSettings.MyobSettings.clMYOBAdvanced

        Dim URLS As Collections.Generic.List(Of String)
        Dim Names As Collections.Generic.List(Of RosterData.RosterLoader.PhoneRecord)

        Dim EmailAddress As String

        un = _comodMain.GetUserIdForPayrollSystem(_comodFiles.GlobalSettings.MYOB)
        pw = _comodMain.GetPasswordForPayrollSystem(_comodFiles.GlobalSettings.MYOB)

        pod_un = _comodMain.GetMyMYOBEmailForPayrollSystem(_comodFiles.GlobalSettings.MYOB)
        pod_pw = _comodMain.GetMyMYOBPasswordForPayrollSystem(_comodFiles.GlobalSettings.MYOB)
        EmailAddress = ""

        uctGridImport.usrRows.Clear()

        m = New clGlobalSettings.MyobSettings.clMYOBAdvanced

        ' If company details cannot be resolved, the grid stays empty because it was cleared
        ' above.
        If DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, _comodFiles.GlobalSettings.MYOB, CurrentUser, EmailAddress, "", False, True, m) = False Then
            Exit Sub
        End If

        URLS = New Collections.Generic.List(Of String)

        If m.URL <> "" Then
            ' A URL containing message text 21468 is split on commas into several entries.
            ' Otherwise the whole value is one entry.
            If m.URL.Contains(StringTable.StringTable.GetMessageText(21468)) Then
                URLS = m.URL.Split(","c).ToList
            Else
                URLS.Add(m.URL)
            End If
        End If

        st = ""

        Names = New Collections.Generic.List(Of RosterData.RosterLoader.PhoneRecord)

        If RosterData.RosterLoader.LoadPhoneRecords(Me, pod_un, pod_pw, un, pw, Names, st) = False Then
            MessageBox.modMessageBox.Show(Me, st, "Cannot Connect")
            Exit Sub
        End If


        Dim x As Integer
        Dim y As Integer
        Dim nn As String

        Dim opas As Collections.Generic.List(Of String)

        ' Iterating from the end keeps the indices still to be visited valid after RemoveAt. An
        ' empty URL list keeps every record.
        For y = Names.Count - 1 To 0 Step -1
            If URLS.Count > 0 Then
                If Not URLS.Contains(Names(y).Number) Then
                    Names.RemoveAt(y)
                End If
            End If
        Next

        opas = New Collections.Generic.List(Of String)

        For x = 0 To Names.Count - 1

            ' Only records whose upper-cased Extension contains message text 12138 become
            ' candidates. Each name is built from Kind, a separator and Label.
            If Names(x).Extension.ToUpper.Contains(StringTable.StringTable.GetMessageText(12138)) Then

                nn = Names(x).Kind & StringTable.StringTable.GetMessageText(4832) & Names(x).Label

                ' opas also records names that are already in the settings, so each name is
                ' considered once even when several records produce it.
                If Not opas.Contains(nn) Then

                    If UserSettingsUtilsv2_0._OptAllowance.modAPIOptAllowance.IndexOf(AllOptAllow, nn) = -1 Then
                        ' The name is the row key, and rows start checked.
                        uctGridImport.usrRows.Add(nn, New Object() {True, nn})
                    End If

                    opas.Add(nn)

                End If

            End If

        Next


    End Sub

End Class
End Namespace
