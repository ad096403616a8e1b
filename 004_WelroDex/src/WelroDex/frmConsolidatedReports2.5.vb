' Builds and runs the report menus of the consolidated reports form. AddSiteSpecificReports picks
' report entries by the session user name and adds them under one strip item, each tagged with its
' report record and given text that ends in a "|REPORT_CRI_<id>|" key. Showthis reads the text
' between the first and last bar of a menu item to look up that item's group visibility.
' RunCustomReport is wired to each item's Click; it builds the form named in the tagged record by
' reflection and starts it. RefreshMenus resets and reloads the menus, applies the skin, then
' reloads controls and reports.
Namespace WelroDex
Partial Public Class frmConsolidatedReports2
    Inherits System.Windows.Forms.Form

#Region " Menu stuff"
    ''' <summary>
    ''' Handles Click from the site specific items. Sender is late bound, so its Tag must hold a
    ''' clCustomReport record, and an empty FormName does nothing.
    ''' </summary>
    Public Sub RunCustomReport(ByVal Sender As System.Object, ByVal e As System.EventArgs)

        Dim MnuItem As clCustomReportsList.clCustomReport = Sender.Tag
        Dim FormName As String = MnuItem.FormName

        If FormName <> "" Then
            Try
                ' The first dot-separated part of FormName is swapped for this assembly's name,
                ' with dots turned to underscores, or put in front of a name without a dot, so
                ' that Type.GetType can find the form in the running assembly.
                Dim strQuery1 As String = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name.Replace(".", "_")
                Dim strQuery As String = FormName.Split("."c)(0)
                ' For example, with an assembly named "My.App", both "Old.frmX" and "frmX" become
                ' "My_App.frmX".
                If FormName.Contains(".") Then FormName = FormName.Replace(strQuery, strQuery1) Else FormName = strQuery1 & "." & FormName

                Dim R = Nothing
                ' If no type matches, Type.GetType returns Nothing and CreateInstance throws, so
                ' control goes to the Catch below. The form also needs a parameterless
                ' constructor.
                R = Activator.CreateInstance(Type.GetType(FormName))

                If R IsNot Nothing Then
                    ' R is typed Object, so CustomReportId and Go are bound at run time. A form
                    ' that lacks either one throws, and the same message is shown.
                    R.CustomReportId = MnuItem.CustomReportId
                    R.Go()
                End If
            Catch ex As Exception
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Woops, was unable to run report!", MsgBoxStyle.OkOnly, Nothing)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Returns whether a menu item should show, and sets its Visible to match when its text carries
    ''' a known group key.
    ''' </summary>
    Public Function Showthis(ByVal Item As System.Windows.Forms.ToolStripMenuItem) As Boolean
        Dim TrueRight As String
        Dim NewItem As String
        Dim pointer As Integer
        Dim cnt As Integer

        TrueRight = Item.Text
        If TrueRight Like "*|*" Then
            pointer = InStr(TrueRight, "|")
            cnt = InStrRev(TrueRight, "|")
            If pointer < cnt Then
                ' InStr and InStrRev give 1-based positions, so a 0-based start of pointer is the
                ' character after the first bar, and the length stops just before the last bar.
                ' For "Sales|REPORT_CRI_2300|", pointer is 6 and cnt is 22, giving Substring(6,
                ' 15) = "REPORT_CRI_2300".
                NewItem = TrueRight.Substring(pointer, cnt - pointer - 1).ToUpper
                ' An unknown key leaves the item as it is, and the item counts as shown.
                If _groupVisibility.ContainsKey(NewItem) = False Then Return True
                Item.Visible = _groupVisibility.Item(NewItem)
                Showthis = _groupVisibility.Item(NewItem)
            Else
                ' A single bar gives pointer = cnt, so the text holds no key.
                Showthis = True
            End If
        Else
            Showthis = True
        End If
    End Function

    Public Sub AddSiteSpecificReports()
        Dim username = WelroDex.Cloud.Session.modSession.Username
        Dim FormsList As New clCustomReportsList
        Dim TextToOpen As System.Windows.Forms.ToolStripMenuItem
        Dim AddedASite As Boolean
        Dim b As System.Windows.Forms.ToolStripMenuItem

        Try
            ' Dropping the old item first keeps repeated calls from adding a second site menu.
            mnuStrip.Items.RemoveByKey("mnuSiteSpecificReports")
        Catch ex As Exception

        End Try

        ' Only the names listed below get entries, and each entry takes its site code from
        ' modSportal.
        Select Case username
            Case "user01",
                 "user02",
                 "user03",
                 "user04",
                 "user05",
                 "user06",
                 "user07",
                 "user08",
                 "user09"
                Try
                    Dim CRN As New clCustomReportsList.clCustomReport

                    CRN.CustomReportId = "2300"
                    CRN.CustomReportName = "Advance Detail Summary (Weekly)"
                    CRN.FormName = "frmAdvanceDetailSummary"
                    CRN.SiteCode = modSportal.SiteCodeForSportal()
                    FormsList.Add(CRN)

                Catch ex As Exception

                End Try

            Case "user10"
                Try
                    Dim CRN As New clCustomReportsList.clCustomReport

                    CRN.CustomReportId = "1003"
                    CRN.CustomReportName = "Generated Reports"
                    CRN.FormName = "frmIEXTRA2_GeneratedReports"
                    CRN.SiteCode = modSportal.SiteCodeForSportal()
                    FormsList.Add(CRN)

                Catch ex As Exception

                End Try

            Case Else
                ' This is a lookup of whole names in the list.
                If Array.IndexOf("user11,user12".Split(","c), WelroDex.Cloud.Session.modSession.Username) >= 0 Then
                    Try
                        Dim CRN As New clCustomReportsList.clCustomReport

                        CRN.CustomReportId = "2400"
                        CRN.CustomReportName = "Custom Export"
                        CRN.FormName = "frmCustomExport"
                        CRN.SiteCode = modSportal.SiteCodeForSportal()
                        FormsList.Add(CRN)

                    Catch ex As Exception

                    End Try
                End If
        End Select

        If FormsList.Count > 0 Then
            b = New System.Windows.Forms.ToolStripMenuItem
            b.Name = "mnuSiteSpecificReports"
            b.Text = "Site Specific Reports"
            AddedASite = False

            For Each CR As clCustomReportsList.clCustomReport In FormsList

                ' An entry with no form name gets no menu item, since RunCustomReport could not
                ' open it.
                If CR.FormName = "" Then
                    ' Don't ADD

                Else
                    ' add
                    TextToOpen = New System.Windows.Forms.ToolStripMenuItem
                    TextToOpen.Name = (CR.CustomReportId)

                    ' Stripping any existing tag before appending one keeps the key from doubling
                    ' when the same record is seen again. It also gives Showthis a
                    ' "REPORT_CRI_<id>" key to look up.
                    CR.CustomReportName = CR.CustomReportName.Replace("|REPORT_CRI_" & CR.CustomReportId & "|", "")
                    TextToOpen.Text = CR.CustomReportName + "|REPORT_CRI_" + CR.CustomReportId + "|"

                    ' The record travels on Tag so that RunCustomReport can read its form name and
                    ' id.
                    TextToOpen.Tag = CR
                    b.DropDownItems.Add(TextToOpen)
                    AddedASite = True
                    AddHandler TextToOpen.Click, AddressOf Me.RunCustomReport

                End If

            Next

            ' The parent item goes on the strip only if at least one child was added.
            If AddedASite Then
                mnuStrip.Items.Add(b)
            End If
        End If

    End Sub

    Public Sub RefreshMenus()
        ' While the skin is ready and no capture is running, the menu panel is emptied and every
        ' tracked item is shown again before the list is dropped below.
        If Helpers2.SkinModule.IsSkinReady AndAlso AppSettings.ControlHelpers.CaptureInProgress = False Then
            Dim TheSkin As New clsSkin2(clsSkin2.ethemeColors.NoTheme, (App.RosterHelpers.ShowInactive AndAlso Not WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer), False)

            Try
                pnlMenuGroups.Controls.Clear()
            Catch ex As Exception

            End Try

            mnuStrip.Visible = True

            For Each MenuEntry As ToolStripItem In _menuItems
                Try
                    MenuEntry.Visible = True
                Catch ex As Exception

                End Try
            Next
        End If

        ' The tracked items are rebuilt from custom reports and the main menu strip before
        ' skinning runs, so the skin is applied after the menus exist.
        _menuItems.Clear()
        AddCustomReports()
        LoadMenuOptions(Me.MainMenuStrip)

        If Helpers2.SkinModule.IsSkinReady AndAlso AppSettings.ControlHelpers.CaptureInProgress = False Then
            ' The second clsSkin2 argument is true only when inactive entries are shown and server
            ' changes are allowed. Without a ready skin, or during a capture, NoTheme is used.
            Dim TheSkin As New clsSkin2(Helpers2.SkinModule.ReadActiveColors(), (App.RosterHelpers.ShowInactive AndAlso Not WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer), False)
            TheSkin.SkinReports(Me, True, False, False)
        Else
            Dim TheSkin As New clsSkin2(clsSkin2.ethemeColors.NoTheme, (App.RosterHelpers.ShowInactive AndAlso Not WelroDex.Cloud.Session.modSession.DisableChangesToDataOnServer), False)
            TheSkin.SkinReports(Me, True, False, False)
        End If

        ' Controls and reports load last, once the menus and skin are in place.
        LoadControls(Me)
        RefreshReports()

    End Sub

#End Region

End Class
End Namespace
