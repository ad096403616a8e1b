' Fills the pay-group and department filters of the roster email-send form and switches its
' advanced publishing layout on or off. LoadPayGroups and loadNewCboDepts build their checklists
' from _comodFiles. ShowAdvanced follows chkShowAdvancedPublishing: it shows or hides the advanced
' controls, reloads the departments, reruns the roster selection handler and LoadFilteredList, and
' resizes the form. On OK, once ProcessOKClick succeeds, the checked departments are added to
' PublishedDepartments.
Imports C1.Win.C1FlexGrid
Imports WelroDex.clCommon
Imports System.Net.Mail
Imports WelroDex.CommonRoutines
Imports System.Data.SqlClient
Imports WelroDex.clGarviDexSettings
Imports WelroDex.clRoster
Imports C1.Win.C1SuperTooltip
Imports C1.Win.C1Command
Imports Renci

Namespace WelroDex
Partial Public Class frmNewLookEmailSend
    Inherits WelroDex.frmEmailRoster


#Region "loading"
    Public Sub LoadPayGroups()
        Dim i As Integer

        ' _hasChanges is set to True while items are cleared, added and checked, and set back to
        ' False at the end, so code that reads the flag during this bulk fill sees it set.
        _hasChanges = True
        cboPayGroupfilter.Items.Clear()

        For i = 0 To _comodFiles.Groups.Current.Groups.Count - 1
            cboPayGroupfilter.Items.Add(_comodFiles.Groups.Current.Groups(i).Name)
        Next

        Dim j As Integer
        ' Every pay group starts checked, so by default all groups are selected.
        For j = 0 To cboPayGroupfilter.Items.Count - 1
            cboPayGroupfilter.SetItemChecked(j, True)
        Next

        _hasChanges = False
    End Sub
    Public Sub loadNewCboDepts()
        Dim d As clDepartment


        ' When departments are not in use, the department controls are hidden and no items are
        ' loaded.
        If Not _comodFiles.Depts.Use Then
            cboDepartments.Visible = False
            lbldept.Visible = False
            nlpbldepts.Visible = False
            Return
        End If

        If _comodFiles.Depts.Use Then
            cboDepartments.CheckBoxes = True
        Else
            cboDepartments.Visible = False
            lbldept.Visible = False
            Return
        End If

        ' A negative user index or an empty AccessibleDepartments list puts every department in
        ' the list; otherwise only departments named in that list are added, each already checked.
        Dim user As Integer = _comodFiles.Access.IndexOfUser(_comodFiles.Access.UserName)

        cboDepartments.Items.Clear()

        For Each d In _comodFiles.Depts.Items

            If user >= 0 AndAlso _comodFiles.Access.Users(user).AccessibleDepartments.Count > 0 Then
                If _comodFiles.Access.Users(user).AccessibleDepartments.Contains(d.Name) Then
                    cboDepartments.AddItem(d.Name, True)
                End If
            Else
                Try
                    cboDepartments.AddItem(d.Name, True)
                Catch ex As Exception
                End Try
            End If
        Next

    End Sub
#End Region

#Region "basic user interface"
    Private Sub OkButtonClick(sender As Object, e As EventArgs)
        Dim Department As String

        ' If ProcessOKClick returns False, the method stops without recording departments or
        ' closing the form.
        If ProcessOKClick() = False Then Exit Sub

        If _comodFiles.Depts.Use Then
            For Each Department In cboDepartments.CheckedItems
                ' The Contains check keeps PublishedDepartments free of duplicates when OK is
                ' clicked more than once.
                If Not PublishedDepartments.Contains(Department) Then
                    PublishedDepartments.Add(Department)
                End If
            Next
        End If

        ' retCancelled is cleared only after a successful OK, and the form closes only when
        ' CloseMe is set.
        retCancelled = False
        If CloseMe Then
            Close()
        End If
    End Sub

#End Region

#Region "ui - advanced"

    Public Sub ShowAdvanced()
        pnlPayGroupfilter.Visible = chkShowAdvancedPublishing.Checked
        pnlAdvanced.Visible = chkShowAdvancedPublishing.Checked
        nlchkSelAllorNone.Visible = chkShowAdvancedPublishing.Checked

        If chkShowAdvancedPublishing.Checked Then
            chkBCC.Visible = True
        Else
            ' Turning advanced mode off also clears chkMessage(False) and the BCC box, so options
            ' that are now hidden do not stay active.
            chkMessage(False) = False
            chkBCC.Checked = False
            chkBCC.Visible = False
        End If

        ' The week-by-week controls appear only when advanced mode is on and the roster is
        ' fortnightly, and week-by-week is unchecked below whenever advanced mode is off.
        chkWeekByWeek.Visible = chkShowAdvancedPublishing.Checked AndAlso _comodFiles.GarviDex.FortnightlyRoster
        pnlFort.Visible = chkShowAdvancedPublishing.Checked AndAlso _comodFiles.GarviDex.FortnightlyRoster
        loadNewCboDepts()
        nlpbldepts.Visible = _comodFiles.Depts.Use
        grdMain.Cols("").Visible = chkShowAdvancedPublishing.Checked

        If Not chkShowAdvancedPublishing.Checked Then
            chkWeekByWeek.Checked = False
        End If

        ' Calls the roster selection handler directly, passing Nothing as the event arguments, so
        ' the form refreshes for the mode just set.
        cboRoster_SelectedIndexChanged(cboRoster, Nothing)

        If chkShowAdvancedPublishing.Checked Then
            Call LoadFilteredList()
            ' Advanced mode uses a fixed 997 by 635 size and shows splitter panel 2. Simple mode
            ' shrinks the form to MinimumSize, widens grdMain so its left and right margins match,
            ' and collapses that panel.
            Size = New Size(997, 635)
            nlSplitterMain.Panel2Collapsed = False
        Else
            Call LoadFilteredList()
            Size = MinimumSize
            grdMain.Width = Width - grdMain.Left * 2
            nlSplitterMain.Panel2Collapsed = True
        End If
    End Sub

#End Region


#Region "Handles"
    Private Sub AdvancedOptionChanged(sender As Object, e As EventArgs)
        ShowAdvanced()
    End Sub

    Private Sub AdvancedCheckToggled(sender As Object, e As EventArgs)
        ShowAdvanced()
    End Sub

    ''' <summary>
    ''' Changing the pay-group selection only reloads the filtered list.
    ''' </summary>
    Private Sub chkSelectPublishGroups_CheckChanged(sender As Object, e As EventArgs)
        LoadFilteredList()
    End Sub

#End Region

End Class
End Namespace
