' Sets up a wizard-style report form. The load handler arranges the tabs and navigation, styles
' the grid and the tab control, restores the window position and saved control values, and
' subscribes the grid restyle and count display to ReportReady. The navigation buttons follow the
' selected tab, and reaching the last tab runs OnReportLoad and shows the print panel instead of
' the finished panel. AddStep records a wizard step in _reportInfo, places a new or given tab
' page, and then re-adds the report tab so it sits after the steps.
Namespace WelroDex
Partial Public Class frmRGBaseReport
    Inherits System.Windows.Forms.Form


#Region "Variables"

    ' Repeats ReportGrid of frmRGBaseReport.4.vb (line 27), the copy that is built.
#If False Then
    Public Property ReportGrid As C1.Win.C1FlexGrid.C1FlexGrid
#End If
#End Region

#Region "Form Events"

    Private Sub HandleFormLoad(sender As Object, e As EventArgs) Handles MyBase.Load

        SetTabs()
        UpdateNavigationButtons()

        'first set the fonts on the grid 
        With ReportGrid
            .Styles.Fixed.Font = New Font(.Font.FontFamily, 11, FontStyle.Regular)
        End With

        SetC1TabVisStyle(Me, DefaultVisualStyle)

        ' The tab text colour follows the instructions label: a white label gives tab text in the
        ' form's back colour, and any other colour gives black.
        If lblInstructions.ForeColor = Color.White Then
            C1TabControl.ForeColor = Me.BackColor
        Else
            C1TabControl.ForeColor = Color.Black
        End If

        LoadCustomReportInfo()

        ' PendingState must hold a boxed Point, or DirectCast throws an InvalidCastException.
        If PendingState IsNot Nothing Then
            Me.Location = DirectCast(PendingState, Point)
        End If

        ResetGridVisualStyle(ReportGrid)
        ReportGrid.VisualStyle = _gridVisualStyle

        'tag some events so we can catch them later
        AddHandler ReportReady, AddressOf ResetVisualStyle
        AddHandler ReportReady, AddressOf ShowGridCounts2

        EnableSaveSettings(False)

        ' The defaults are captured before any saved values are loaded, so they reflect the
        ' controls' initial state. ControlValues is then cleared, so only the values loaded by the
        ' next two calls are applied.
        DefaultValues = GetValuesForControls(Me)
        ControlValues.Clear()

        LoadSavedControlValuesFromCustomReport()
        LoadLastRunSettingsForUser()

        ' If nothing was loaded, the controls keep the values captured as defaults.
        If ControlValues.Count > 0 Then
            SetValuesForControls(Me, ControlValues)
        End If

        EnableSaveSettings(True)

        IsRestoring = True
        GetHideSitesTimer().Enabled = True

        If Global.AppSettings.ControlHelpers.CaptureInProgress And Not Global.ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then

            C1TabControl.ResetVisualStyle()
            C1TabControl.VisualStyle = C1.Win.C1Command.VisualStyle.Office2007Blue
            NewLookBackColor(Me)

            Dim tb As NewTitleBar = GETTB()
            If tb IsNot Nothing Then
                ApplyControlHelper(tb)
                tb.Dock = DockStyle.None
                tb.Dock = DockStyle.Top
                tb.BackColor = Color.Red
                tb.SendToBack()
                tb.ResumeLayout()
            End If

        End If

        Me.Height = Me.Height - 1
        Me.Width = Me.Width - 1

        ' The department restrictions item shows only when departments are restricted and not
        ' every department is accessible.
        GetDeptRestrictionsItem(Me).Visible = IsRestrictDepartments(_comodFiles.Access) AndAlso Not AreAllDepartmentsAccessible(_comodFiles.Access)

        Me.Invalidate()

    End Sub

    ''' <summary>
    ''' Searches only the form's direct children and returns the first NewTitleBar found, or Nothing
    ''' when there is none.
    ''' </summary>
    Public Function GETTB() As NewTitleBar

        For Each c As Object In Me.Controls
            If TypeOf c Is NewTitleBar Then
                Return c
            End If
        Next
        Return Nothing
    End Function
#End Region


#Region "Methods"

    Public Sub ResetVisualStyle()

        ResetGridVisualStyle(ReportGrid)
        ReportGrid.VisualStyle = _gridVisualStyle

    End Sub


    Private Sub UpdateNavigationButtons()

        ' Does nothing while Loading is set.
        If Not Loading Then

            Me.SuspendLayout()

            ' Both buttons are enabled first, and the checks below then narrow them down.
            btnPrevious.Enabled = True
            Me.btnNext.Enabled = True

            GetPrintPanel(Me).Visible = False
            GetFinishedPanel(Me).Visible = True

            If C1TabControl.SelectedIndex <> 0 Then
                btnPrevious.Enabled = True
            Else
                btnPrevious.Enabled = False
            End If

            ' Example with three tabs: at index 0, Previous is disabled and Next is enabled. At
            ' index 2, Next is disabled and the report loads. With only one tab this branch never
            ' runs, so Next stays enabled.
            If C1TabControl.SelectedIndex = C1TabControl.TabCount - 1 AndAlso C1TabControl.TabCount > 1 Then

                Me.btnNext.Enabled = False
                btnFinished.Select()
                OnReportLoad(btnFinished, Nothing)

                GetPrintPanel(Me).Visible = True
                GetFinishedPanel(Me).Visible = False

            Else
                Me.btnNext.Enabled = True
            End If

            ' The print options are re-synced from _reportInfo on every navigation.
            GetLandscapeCheck(Me).Checked = _reportInfo.Landscape
            GetShrinkToFitCheck(Me).Checked = _reportInfo.ShrinkToFit

            Me.ResumeLayout()

        End If

    End Sub


#Region "Buttons"

    Private Sub HandleNavigationEvent(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click

        Me.Close()

    End Sub

    ''' <summary>
    ''' Returns the new step's index in WizardSteps, or -1 if any exception occurs.
    ''' </summary>
    Public Function AddStep(ByVal StepTitle As String, ByVal HelpString As String, Optional ByVal AtPosition As Integer = -1, Optional ByVal SpecificTabPage As C1.Win.C1Command.C1DockingTabPage = Nothing) As Integer

        Try

            Dim NewStep As New clReportInfo.clWizardStep
            NewStep.StepTitle = StepTitle
            NewStep.HelpString = HelpString
            NewStep.StepIndex = -1
            NewStep.TabPage = SpecificTabPage
            NewStep.DataCollectors = New List(Of clReportInfo.clDataCollector)

            AddWizardStep(_reportInfo, NewStep)

            'now save the index into the returnvalue
            NewStep.StepIndex = _reportInfo.WizardSteps.Count - 1

            ' When a tab page is supplied, it is used as is and is not added to the tab control
            ' here.
            If SpecificTabPage Is Nothing Then

                Dim newTp As New C1.Win.C1Command.C1DockingTabPage
                newTp.Name = "Step " & NewStep.StepIndex.ToString

                newTp.Visible = True

                NewStep.TabPage = newTp

                Dim tbcontainer As New FlowLayoutPanel

                tbcontainer.Name = "tbHost" & NewStep.StepIndex.ToString

                newTp.Text = NewStep.StepTitle
                newTp.Visible = True

                'if the atpos param is not negative, then we will add and reposition everything
                'and insert it at the position
                If AtPosition < 0 Then
                    C1TabControl.TabPages.Add(newTp)
                Else

                    Dim tplist As New List(Of C1.Win.C1Command.C1DockingTabPage)

                    For Each TabP As Object In C1TabControl.TabPages

                        tplist.Add(TabP)

                    Next

                    Try
                        C1TabControl.TabPages.Clear()
                    Catch ex As Exception

                    End Try

                    C1TabControl.TabPages.Clear()

                    For i As Integer = 0 To tplist.Count - 1

                        If i = AtPosition Then
                            C1TabControl.TabPages.Add(newTp)
                        End If
                        C1TabControl.TabPages.Add(tplist(i))

                    Next

                    If AtPosition >= tplist.Count Then
                        C1TabControl.TabPages.Add(newTp)
                    End If

                End If

            End If

            With C1TabControl

                ' The report tab is removed and added back at the end, so it stays last even after
                ' an insertion. UpdateNavigationButtons treats the last tab as the point where the
                ' report runs.
                If .TabPages.Contains(GetReportTab(Me)) Then
                    .TabPages.Remove(GetReportTab(Me))
                End If

                SetChangeFilters(Me)

                .TabPages.Add(GetReportTab(Me))

                ' Selection returns to the first step once there is more than the report tab.
                If .TabCount > 1 Then
                    'select the original first step
                    .SelectedIndex = 0
                End If

            End With

            Return NewStep.StepIndex

        Catch ex As Exception

            Return -1

        End Try

    End Function


#End Region

#End Region

End Class
End Namespace
