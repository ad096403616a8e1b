' Builds the role pick lists and the column layout of an hours-by-date timesheet report.
' LoadLeaveRolesAndPHRoles fills four list views from the current pay group's roles and records
' public-holiday and worked role names. MakeLists then copies the user's checked annual and sick
' leave entries into DateHeaderNames and LeaveRoleNames, and adds more role names from a given pay
' group. MakeDataTable builds a fresh _reportTable with fixed text columns, four numeric columns
' for each day of the chosen period, and fixed totals columns, noting some names in ColumnNames.
' None of these methods clears the role or header name lists; they only append to them.
Imports ObsaTo.Core
Imports WelroDex.Cloud.Session

Namespace WelroDex
Partial Public Class frmRGTimeSheetHoursByDate
    Inherits frmRGBaseReport

#Region "Declarations"

    ''' <summary>
    ''' Names of roles flagged ApplicPHOnly, gathered without duplicates by both methods below;
    ''' neither method clears it, so names persist across calls.
    ''' </summary>
    Private PHRoleNames As List(Of String)

#End Region

#Region "Form Functions"
    ''' <summary>
    ''' Rebuilds the four role list views from the current pay group. One role can appear in several
    ''' lists: an accruing role goes to both TOIL lists, a leave role to both leave lists, and a
    ''' worked role also to lbToilBanked.
    ''' </summary>
    Public Sub LoadLeaveRolesAndPHRoles()
        Dim objPayGroup As PayGroup
        Dim intRoleIndex, intMaxRoles As Integer
        Dim strRoleName As String

        'OTHER : CREATE LEAVE LISTS 
        lbAnnualLeaveCodes.Items.Clear()
        lbSickLeaveCodes.Items.Clear()
        lbToilBanked.Items.Clear()
        lbToilPaidRoles.Items.Clear()

        'Add an empty column to each list
        lbAnnualLeaveCodes.Columns.Add("")
        lbSickLeaveCodes.Columns.Add("")
        lbToilBanked.Columns.Add("")
        lbToilPaidRoles.Columns.Add("")

        ' The pay group currently selected for the site; its Roles collection drives every list
        ' filled below.
        objPayGroup = New clsSiteFiles(Username, _comodFiles.GarviDex, _comodFiles.Access, Nothing).Site_PayGroups(Me).Current

        lbAnnualLeaveCodes.HeaderStyle = ColumnHeaderStyle.None
        lbSickLeaveCodes.HeaderStyle = ColumnHeaderStyle.None
        lbToilBanked.HeaderStyle = ColumnHeaderStyle.None
        lbToilPaidRoles.HeaderStyle = ColumnHeaderStyle.None

        'CREATES LISTS
        With objPayGroup
            intMaxRoles = .Roles.Count - 1
            For intRoleIndex = 0 To intMaxRoles
                strRoleName = .Roles(intRoleIndex).Name

                'Roles that accrue time in lieu
                If .Roles(intRoleIndex).AccrueAdd OrElse .Roles(intRoleIndex).Accrue <> "" Then
                    lbToilPaidRoles.Items.Add(New ListViewItem(strRoleName))
                    lbToilBanked.Items.Add(New ListViewItem(strRoleName))
                End If

                If .Roles(intRoleIndex).IsLeave Then
                    'Add Role To Leave Lists
                    lbSickLeaveCodes.Items.Add(New ListViewItem(strRoleName))
                    lbAnnualLeaveCodes.Items.Add(New ListViewItem(strRoleName))
                End If

                'Public holiday roles
                If .Roles(intRoleIndex).ApplicPHOnly Then
                    If PHRoleNames.Contains(strRoleName) = False Then
                        PHRoleNames.Add(strRoleName)
                    End If
                End If

                'Create ROSTERED HOURS
                If .Roles(intRoleIndex).IsWorked Then
                    ' lbToilBanked gets a worked role only in the same step that first records it
                    ' in WorkedRoleNames, and this method does not clear that list.
                    If WorkedRoleNames.Contains(strRoleName) = False Then
                        WorkedRoleNames.Add(strRoleName)
                        lbToilBanked.Items.Add(New ListViewItem(strRoleName))
                    End If
                End If
            Next
        End With

        'Resize all lists so that the headers are full visible to the user
        lbAnnualLeaveCodes.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        lbSickLeaveCodes.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        lbToilBanked.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)
        lbToilPaidRoles.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)

    End Sub

    ''' <summary>
    ''' Reads the user's ticks, so it needs LoadLeaveRolesAndPHRoles to have filled the list views
    ''' first. Checked annual leave codes go into DateHeaderNames and checked sick codes into
    ''' LeaveRoleNames, each without duplicates. It then repeats the public-holiday and worked-role
    ''' collection against the supplied pay group, without touching any list view.
    ''' </summary>
    Public Sub MakeLists(ByVal PayGroup As PayGroup)
        Dim intLeaveCodeIndexCount, intSickCodeIndexCount As Integer
        Dim strLeaveCode, strSickCode As String
        Dim intRoleIndex As Integer
        Dim strRoleName As String

        'ANNUAL LEAVE
        For intLeaveCodeIndexCount = 0 To lbAnnualLeaveCodes.CheckedItems.Count - 1
            strLeaveCode = lbAnnualLeaveCodes.CheckedItems(intLeaveCodeIndexCount).Text

            If DateHeaderNames.Contains(strLeaveCode) = False Then
                DateHeaderNames.Add(strLeaveCode)
            End If
        Next

        'SICK LEAVE
        For intSickCodeIndexCount = 0 To lbSickLeaveCodes.CheckedItems.Count - 1
            strSickCode = lbSickLeaveCodes.CheckedItems(intSickCodeIndexCount).Text

            'Create Sick Hours List
            If LeaveRoleNames.Contains(strSickCode) = False Then
                LeaveRoleNames.Add(strSickCode)
            End If
        Next

        With PayGroup
            For intRoleIndex = 0 To .Roles.Count - 1
                strRoleName = .Roles(intRoleIndex).Name

                'Public holiday roles
                If .Roles(intRoleIndex).ApplicPHOnly Then
                    'Dont add if contains
                    If Not PHRoleNames.Contains(strRoleName) Then
                        PHRoleNames.Add(strRoleName)
                    End If
                End If

                'CREATE LIST OF WORKERS HOURS
                If .Roles(intRoleIndex).IsWorked Then
                    If Not WorkedRoleNames.Contains(strRoleName) Then
                        WorkedRoleNames.Add(strRoleName)
                    End If
                End If
            Next
        End With
    End Sub


    ''' <summary>
    ''' Replaces _reportTable with an empty table whose columns are all named from string resources.
    ''' A DataTable rejects duplicate column names, so every lookup and each per-day prefix must
    ''' yield distinct text.
    ''' </summary>
    Public Sub MakeDataTable()
        Dim datEndDate, datTempDate As DateTime
        Dim strDate As String

        _reportTable = New DataTable
        ' Rebuilt from scratch so it ends up holding the second column of each day plus one totals
        ' column.
        ColumnNames.Clear()

        With _reportTable
            ' Adding with an empty name gives a default name that is overwritten at once; these
            ' four leading text columns default to an empty string.
            With .Columns.Add("")
                .ColumnName = StringResources2.StringTable.GetMessageText(319492)
                .DefaultValue = ""
            End With

            With .Columns.Add("")
                .ColumnName = LookupValue(588868)
                .DefaultValue = ""
            End With

            With .Columns.Add("")
                .ColumnName = LookupValue(588846)
                .DefaultValue = ""
            End With

            With .Columns.Add("")
                .ColumnName = LookupValue(441094)
                .DefaultValue = ""
            End With

            ' Only the date part is kept, so times on the pickers do not change the day count.
            datTempDate = SrPeriodSel.dtpStart.Value.Date
            datEndDate = SrPeriodSel.dtpEnd.Value.Date

            'ONE SET OF COLUMNS PER DAY
            Do
                strDate = MakeDateColStr(datTempDate)

                With .Columns.Add("")
                    .ColumnName = strDate & LookupValue(589206)
                    .DataType = GetType(Single)       'MAKE COLUMNS NUMERIC
                    .DefaultValue = 0
                End With

                With .Columns.Add("")
                    .ColumnName = strDate & LookupValue(589226)
                    .DataType = GetType(Single)
                    .DefaultValue = 0
                    ' Only the second of each day's four columns is recorded in ColumnNames.
                    ColumnNames.Add(.ColumnName)
                End With

                With .Columns.Add("")
                    .ColumnName = strDate & LookupValue(589248)
                    .DataType = GetType(Single)
                    .DefaultValue = 0
                End With

                With .Columns.Add("")
                    .ColumnName = strDate & StringResources2.StringTable.GetMessageText(589258)
                    .DataType = GetType(Single)
                    .DefaultValue = 0
                End With

                datTempDate = datTempDate.AddDays(1)
            Loop While datTempDate <= datEndDate

            'TOTAL HOURS
            With .Columns.Add("")
                .ColumnName = LookupValue(588802)
                .DataType = GetType(Single)
                .DefaultValue = 0
            End With

            ' Created under one resource text and then renamed to the looked-up value, this is the
            ' only string column here with a non-empty default.
            With .Columns.Add(StringResources2.StringTable.GetMessageText(257310))
                .ColumnName = LookupValue(257310)
                .Caption = ""
                .DefaultValue = StringResources2.StringTable.GetMessageText(51978)
                .DataType = GetType(String)
            End With

            With .Columns.Add("")
                .ColumnName = LookupValue(589268)
                .DefaultValue = 0
                .DataType = GetType(Single)
            End With

            With .Columns.Add("")
                .ColumnName = LookupValue(589292)
                .DefaultValue = 0
                .DataType = GetType(Single)
            End With

            With .Columns.Add("")
                .ColumnName = LookupValue(589316)
                .DefaultValue = 0
                .DataType = GetType(Single)
            End With
            ' Added after its column, so ColumnNames ends with this totals column after all the
            ' per-day entries.
            ColumnNames.Add(CStr(LookupValue(589316)))

            With .Columns.Add("")
                .ColumnName = LookupValue(589340)
                .DefaultValue = 0
                .DataType = GetType(Single)
            End With

            With .Columns.Add("")
                .ColumnName = StringResources2.StringTable.GetMessageText(589366)
                .DefaultValue = 0
                .DataType = GetType(Single)
            End With

            With .Columns.Add("")
                .ColumnName = LookupValue(588932)
                .DefaultValue = 0
                .DataType = GetType(Single)
            End With

            With .Columns.Add("")
                .ColumnName = StringResources2.StringTable.GetMessageText(588988)
                .DefaultValue = 0
                .DataType = GetType(Single)
            End With

            With .Columns.Add("")
                .ColumnName = LookupValue(589396)
                .DefaultValue = 0
                .DataType = GetType(Single)
            End With

            ' These two columns keep the default String type and DBNull default; the last is named
            ' directly by Add and typed as Date.
            .Columns.Add("").ColumnName = StringResources2.StringTable.GetMessageText(43298)
            .Columns.Add("").ColumnName = LookupValue(67442)
            .Columns.Add(CStr(LookupValue(589026))).DataType = GetType(Date)
        End With
    End Sub
#End Region

End Class
End Namespace
