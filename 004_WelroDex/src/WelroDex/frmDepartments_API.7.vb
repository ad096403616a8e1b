' Builds the department list view: it adds the column headers that the payroll and roster settings
' call for, then fills one row per department with names, optional job codes, ratios and maximum
' hours, colours and a GPS tag. Whether departments can be edited follows from the department
' option, and the form closes early if tracking categories cannot be obtained. Finally, each
' column is resized to fit its widest text.
Option Strict On
Option Explicit On


Imports VB = Microsoft.VisualBasic

Namespace WelroDex
Partial Public Class frmDepartments_API
    Inherits System.Windows.Forms.Form

    Private Sub PopulateDepartmentList()

        Dim lvwItem As ListViewItem
        Dim lp As Integer
        Dim strMyobJob As String
        Dim strParallelJob As String
        Dim clrFore As System.Drawing.Color
        Dim clrBack As System.Drawing.Color
        Dim lngWidth As Integer
        Dim lngMaxWidth As Integer
        Dim lngColIndex As Integer
        Dim lngListCols As Integer

        ' Columns are rebuilt from scratch on every call, and rows later append sub-items in the
        ' same order the columns are added here, so the two sequences must stay in step.
        lvwDepartments.Columns.Clear()
        lvwDepartments.Columns.Add(CStr(Global.StringTable.StringTable.GetMessageText(44968)))

        ' The result decides whether each row gets a job sub-item; the parallel column is assumed
        ' absent unless parallel payrolls are running.
        IncludeMyobJobColumn = PopulateColumnsForFormat(GarviDex.PayrollFormat)
        IncludeParallelMyobColumn = False

        If GarviDex.RunningParallelPayrolls Then
            IncludeParallelMyobColumn = PopulateColumnsForFormat(GarviDex.ParallelPayrollFormat)
        End If

        ' Ratio and maximum-hours columns are left out under central control, and the row loop
        ' applies the same checks so values stay under their headers.
        If GarviDex.ShowRatios Then
            If Not Depts.CentralControl Then
                lvwDepartments.Columns.Add(CStr(ResolveResourceObject(326802)))
            End If
        End If

        If GlobalSettings.Roster.EnableAlertForMaxDeptHours Then
            If Not Depts.CentralControl Then
                lvwDepartments.Columns.Add(CStr(ResolveResourceObject(326816)))
            End If
        End If

        SizeDepartmentColumns()

        ' With no departments, editing is disabled and the checkbox is cleared; site setup enables
        ' it; any other option only disables editing.
        If GarviDex.DepartmentOption = enmDeptOptions.NO_DEPARTMENTS Then
            DisableDepartmentEditing()
            Me.chkRosterByDept.Checked(False) = False
        ElseIf GarviDex.DepartmentOption = enmDeptOptions.ALLOW_SETUP_AT_SITE Then
            ' If tracking categories are needed but cannot be obtained, the form closes and no
            ' rows are added.
            If Not WelroDex.Xero.modXero.GetTrackingCategoriesIfRequired(Me, False, GarviDex.PayrollFormat, GlobalSettings.MYOB, "", mTrackCats) Then
                Me.Close()
                Exit Sub
            End If

            ' The checkbox is made visible only when no capture is in progress.
            If Not Global.AppSettings.ControlHelpers.CaptureInProgress Then
                Me.chkRosterByDept.Visible = True
            End If

            Me.chkRosterByDept.Checked(False) = Depts.Use
        Else
            DisableDepartmentEditing()
        End If

        If GarviDex.DepartmentOption = enmDeptOptions.ALLOW_SETUP_AT_SITE Then

            ' Only site setup fills rows with job, ratio and maximum-hours values.
            For lp = 0 To Depts.Items.Count - 1
                lvwItem = lvwDepartments.Items.Add(Depts.Items(lp).Name)

                If IncludeMyobJobColumn Then
                    If UsingXero(False) Then
                        ' When the tracking category lookup returns an empty name, the stored job
                        ' value itself is shown.
                        strMyobJob = FindTrackCatName(Depts.Items(lp).MYOBJob)
                        If strMyobJob = "" Then
                            strMyobJob = Depts.Items(lp).MYOBJob
                        End If
                        lvwItem.SubItems.Add(strMyobJob)
                    Else
                        lvwItem.SubItems.Add(Depts.Items(lp).MYOBJob)
                    End If
                End If

                If IncludeParallelMyobColumn Then
                    If UsingXero(True) Then
                        strParallelJob = FindParallelTrackCatName(Depts.Items(lp).ParallelMYOBJob)
                        If strParallelJob = "" Then
                            strParallelJob = Depts.Items(lp).ParallelMYOBJob
                        End If
                        lvwItem.SubItems.Add(strParallelJob)
                    Else
                        lvwItem.SubItems.Add(Depts.Items(lp).ParallelMYOBJob)
                    End If
                End If

                ' The item's current colours are passed in as defaults, so they remain if the
                ' department has no colours of its own.
                clrFore = lvwItem.ForeColor
                clrBack = lvwItem.BackColor
                Colours.GetDeptColours(Depts.Items(lp).Name, clrFore, clrBack)

                lvwItem.BackColor = clrBack
                lvwItem.ForeColor = clrFore

                If GarviDex.ShowRatios Then
                    If Not Depts.CentralControl Then
                        lvwItem.SubItems.Add(CStr(Depts.Items(lp).Ratio))
                    End If
                End If

                If GlobalSettings.Roster.EnableAlertForMaxDeptHours Then
                    If Not Depts.CentralControl Then
                        lvwItem.SubItems.Add(CStr(Depts.Items(lp).MaxHours))
                    End If
                End If

                ' The tag holds the GPS x and y joined by a separator taken from the resources.
                lvwItem.Tag = Depts.Items(lp).GPSx & CStr(ResolveResourceObject(21468)) & Depts.Items(lp).GPSy
            Next lp

            ' Under central control, departments cannot be created or deleted from this form.
            If Depts.CentralControl Then
                btnDepartmentCreate.Visible = False
                btnDepartmentDelete.Visible = False
            End If

        ElseIf GarviDex.DepartmentOption = enmDeptOptions.ROSTER_BY_DEPARTMENT Then

            ' Roster-by-department rows carry only the name, colours and GPS tag, and editing
            ' stays disabled.
            For lp = 0 To Depts.Items.Count - 1
                lvwItem = lvwDepartments.Items.Add(Depts.Items(lp).Name)
                lvwItem.Tag = Depts.Items(lp).GPSx & CStr(ResolveResourceObject(21468)) & Depts.Items(lp).GPSy

                clrFore = lvwItem.ForeColor
                clrBack = lvwItem.BackColor
                Colours.GetDeptColours(Depts.Items(lp).Name, clrFore, clrBack)

                lvwItem.BackColor = clrBack
                lvwItem.ForeColor = clrFore
            Next lp

            DisableDepartmentEditing()
        Else
            DisableDepartmentEditing()
        End If

        lngListCols = Me.lvwDepartments.Columns.Count - 1

        ' Each column width is set to the widest of its header and its cells, each measured plus
        ' 15; for a 60-pixel header and a 90-pixel cell, the result is max(75, 105) = 105.
        For lngColIndex = 0 To lngListCols
            lngMaxWidth = measureStringWidth(Me.lvwDepartments.Columns(lngColIndex).Text, Me.lvwDepartments.Font) + 15

            For lp = 0 To Me.lvwDepartments.Items.Count - 1

                ' Rows with fewer sub-items than columns are skipped for that column, so their
                ' columns are sized from the header alone.
                If lngColIndex < Me.lvwDepartments.Items(lp).SubItems.Count Then
                    lngWidth = measureStringWidth(Me.lvwDepartments.Items(lp).SubItems(lngColIndex).Text, Me.lvwDepartments.Items(lp).SubItems(lngColIndex).Font) + 15

                    If lngWidth > lngMaxWidth Then
                        lngMaxWidth = lngWidth
                    End If
                End If

            Next lp

            ' This overwrites whatever widths were set earlier in this method.
            Me.lvwDepartments.Columns(lngColIndex).Width = lngMaxWidth
        Next lngColIndex

    End Sub

End Class
End Namespace
