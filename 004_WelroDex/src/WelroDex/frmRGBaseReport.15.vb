' Applies a saved custom report layout to the grid, deletes the selected custom report, and
' restyles the form's controls. ApplyCustomisation copies the current private columns into the
' saved layout, replaces GridActions with that layout's CloneMe result, and then refreshes the
' grid, the groups and the context menu. HandleCustomReportCommand removes the selected report,
' saves the list, reloads it and resets the report. The NewLook methods walk the control tree
' recursively.
Imports System.Math
Imports C1.Win.C1FlexGrid
Namespace WelroDex
Partial Public Class frmRGBaseReport
    Inherits System.Windows.Forms.Form

    Public Sub ApplyCustomisation(ByVal CustomID As String)
        Dim oSavedReport As clCustomReportsList.clCustomReport
        Dim i As Long = 0
        oSavedReport = CustomReports.Item(CustomID)
        ' When no saved report matches CustomID, the form is left unchanged.
        If oSavedReport IsNot Nothing Then
            ReportID = CustomID
            lblReportId.Text = CustomID
            Dim ThisColumn As clGRidActions.ClColumnProperties
            Dim CurrentColumnCount As Long = GridActions.PrivateColumns.Count - 1
            Do While i <= CurrentColumnCount
                ThisColumn = GridActions.PrivateColumns.Values(i)
                Dim NewColumnProps As clGRidActions.ClColumnProperties = oSavedReport.SavedReportInfo.addColumn(ThisColumn.ColName, True, -1, False, False, clGRidActions.ClColumnProperties.ecolNumericActions.None, False, Nothing)
                NewColumnProps.IsPrivate = True
                NewColumnProps.GroupBy = False
                i = i + 1
            Loop
            GridActions = oSavedReport.SavedReportInfo.CloneMe
            ' The refresh runs only after GridActions is replaced, so it reflects the saved
            ' layout.
            ApplyReportGridActions()
            ReportGroup.NumericActionColumns = GridActions.NumericActionColumns
            ReportGroup.UpdateGroups()
            LoadContextMenu()
        End If
    End Sub

    Private Sub HandleCustomReportCommand(sender As Object, e As EventArgs)
        Dim ThisIndex As Integer
        Dim oReport As clCustomReportsList.clCustomReport
        If CustomReports.Count <> 0 Then
            ThisIndex = CustomReports.indexofCustomId(CStr(cmbCustomReports.SelectedValue))
            If ThisIndex >= 0 Then
                LoadCustomReportID = ""
                oReport = CustomReports.Item(ThisIndex)
                CustomReports.RemoveAt(ThisIndex)
                CustomReports.SaveCustomReports(ReportIdentifier, UserName, oReport, "")
                LoadCustomReportInfo()
                ResetReport(False)
                LoadCustomReportID = ""
            End If
            ' Runs whenever the list is non-empty, even if the selected ID was not found.
            TellParent()
        End If
    End Sub

    Public Sub NewLookControl(ByRef FromCtl As Control)
        Dim ctl As Control
        If FromCtl.Controls.Count > 0 Then
            Dim ChildCtls As Object
            For Each ChildCtls In FromCtl.Controls
                ' Children are handled first, depth-first, before this control is considered.
                NewLookControl(ChildCtls)
            Next
        End If
        If TypeOf FromCtl Is Label Or TypeOf FromCtl Is Button Then
            ctl = Nothing
        Else : Exit Sub
        End If
        If TypeOf FromCtl Is Label Then
            ctl = New NewLabel
        End If
        If TypeOf FromCtl Is Button Then
            ctl = New NewButton
        End If
        With FromCtl
            ctl.Anchor = .Anchor
            ctl.Dock = .Dock
            ctl.Text = .Text
            .Visible = False
            ctl.Parent = .Parent
            ctl.Location = .Location
            ' The replacement is 20% wider and 10% taller, so a 100x20 control becomes 120x22.
            ctl.Size = New Size(.Size.Width * 1.2, .Size.Height * 1.1)
        End With
        AppSettings.ControlHelpers.ReplaceControl(FromCtl, ctl)

    End Sub

    Public Sub NewLookBackColor(FromCtl As Object)
        ' Exits before recursing, so the title bar's children also keep their colours.
        If TypeOf FromCtl Is NewTitleBar Then Exit Sub
        Try
            ' Late-bound call; any exception is swallowed.
            FromCtl.BackColor = Color.White
        Catch ex As Exception

        End Try
        If FromCtl.Controls.Count > 0 Then
            For Each ctl As Control In FromCtl.Controls
                NewLookBackColor(ctl)
            Next
        End If
    End Sub

    Public Sub DoNewLook()

        Me.nlpnlButtons.Visible = False
        pnlButtons.Visible = True
    End Sub
End Class
End Namespace
