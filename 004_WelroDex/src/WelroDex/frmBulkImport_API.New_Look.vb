' A restyled bulk import form that reuses its base form's import data and shows imported rows in
' four separate lists by status. The constructor stores the award details and settings, loads four
' status names into nssMain and starts with only the create list visible. AddHeadingToGrid builds
' identical columns on lvwStaff and the four status lists, and must run before rows are added.
' AddToListView then turns each data row into one list item, colours cells named in ColsChanged
' for uploaded rows, and adds the item to the list for its status.
Imports System.ComponentModel

Namespace WelroDex
    Partial Public Class frmNewLookBulkImport_API
        Inherits frmBulkImport_API

        '##########################################################################
        ' Properties
        '--------------------------------------------------------------------------

        '##########################################################################
        ' Constructors
        '--------------------------------------------------------------------------
        Public Sub New()

            ' This call is required by the designer.
            InitializeComponent()

        End Sub
        Public Sub New(ByVal AwardDetails As SortedList(Of String, clGroups), ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat)
            InitializeComponent()

            mAwardDetails = AwardDetails
            Me.RunningParallel = RunningParallel
            Me.PayrollFormat = PayrollFormat

            Dim lstGroups As New List(Of String)


            ' These four names are the same status values that AddToListView switches on when it
            ' picks a list.
            lstGroups.Add(modRosterEnums.ColNames.OKToCreate)
            lstGroups.Add(modRosterEnums.ColNames.Uploaded)
            lstGroups.Add(modRosterEnums.ColNames.OKToDelete)
            lstGroups.Add(modRosterEnums.ColNames.Suspend)

            nssMain.SetItems(lstGroups)

            ' Called after the award details, parallel flag, payroll format and selector items are
            ' assigned, so it sees the values passed in.
            RefreshControlStates()


            AppSettings.ControlHelpers.ReplaceControl(btnOK, nbtDone)
            AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)
            AppSettings.ControlHelpers.ReplaceControl(lblStaffCount, nllblEmployees)
            AppSettings.ControlHelpers.ReplaceControl(pbEmployees, nlpbEmployees)
            AppSettings.ControlHelpers.ReplaceControl(lblSiteCount, nllblStores)
            AppSettings.ControlHelpers.ReplaceControl(pbStores, nlpbStores)

            ' Only the create list starts visible; the update, delete and invalid lists stay
            ' hidden until their Visible flag is changed.
            nlvCreate.Visible = True
            nlvUpdate.Visible = False
            nlvDelete.Visible = False
            nlvInvalid.Visible = False
            nlvUpdate.OverrideNewLookColor = True

        End Sub

        '##########################################################################
        ' Methods
        '%%%%%%%%%% Heading and Column Data %%%%%%%%%%
        Public Overrides Sub AddHeadingToGrid()

            ' Both the items and the columns of all five views are emptied before rebuilding, so
            ' calling this again does not duplicate columns.
            lvwStaff.Clear()
            nlvCreate.Clear()
            nlvUpdate.Clear()
            nlvDelete.Clear() 'Clear the columns out first
            nlvInvalid.Clear()

            lvwStaff.Columns.Clear()
            nlvCreate.Columns.Clear()
            nlvUpdate.Columns.Clear()
            nlvDelete.Columns.Clear()
            nlvInvalid.Columns.Clear()

            Dim lastHeading As Integer = mHeadings.Count - 1
            ' Each heading serves as both column key and header text, and every view gets the same
            ' columns in the same order, so cell positions match across the lists.
            For i As Integer = 0 To lastHeading
                lvwStaff.Columns.Add(mHeadings(i), mHeadings(i))
                nlvCreate.Columns.Add(mHeadings(i), mHeadings(i))
                nlvUpdate.Columns.Add(mHeadings(i), mHeadings(i))
                nlvDelete.Columns.Add(mHeadings(i), mHeadings(i))
                nlvInvalid.Columns.Add(mHeadings(i), mHeadings(i))
            Next

            ' HeaderSize fits each column to its header text rather than to row contents, since no
            ' rows have been added yet.
            lvwStaff.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            nlvCreate.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            nlvUpdate.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            nlvDelete.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)
            nlvInvalid.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize)

        End Sub
        Public Overrides Sub AddToListView(ByVal DataGridRow As System.Data.DataRow, ByVal SortedColHeadingOrder As SortedList(Of Integer, String), ByVal Status As String)
            Dim li As New ListViewItem

            'Employee's Name
            Dim FirstName As String = ""
            ' Each name part falls back to an empty string if reading it throws, for example when
            ' the column is absent, so the key can always be built.
            Try : FirstName = DataGridRow(ColNames.FirstName).ToString : Catch : End Try
            Dim Surname As String = ""
            Try : Surname = DataGridRow(ColNames.Surname).ToString : Catch : End Try
            Dim StoreName As String = ""
            Try : StoreName = DataGridRow(ColNames.SiteName).ToString : Catch : End Try
            Dim StoreNumber As String = ""
            Try : StoreNumber = DataGridRow(ColNames.SiteNumber).ToString : Catch : End Try

            Dim key As String
            ' With FirstName "Ann", an empty Surname, StoreName "North" and StoreNumber "7", the
            ' key is "Ann  North 7" (two spaces). It is looked up in ColsChanged exactly as built.
            key = FirstName & " " & Surname & " " & StoreName & " " & StoreNumber

            Dim lastCol As Integer = SortedColHeadingOrder.Count - 1
            ' Starts at index 1, so the first entry of SortedColHeadingOrder is skipped. With five
            ' entries, lastCol is 4 and four cells are added, following the sorted list's key
            ' order.
            For j As Integer = 1 To lastCol

                Dim ColName As String = SortedColHeadingOrder.Values(j)
                Dim IsColumnChanged As Boolean = False

                ' Changed-cell highlighting applies only to rows with Uploaded status. For every
                ' other status each cell keeps the item's own back colour.
                If Status = ColNames.Uploaded Then
                    If ColsChanged.ContainsKey(key) Then
                        If ColsChanged(key).Contains(ColName) Then
                            IsColumnChanged = True
                        End If
                    End If

                End If


                ' A cell listed as changed for this key gets an orange background; the text and
                ' font stay the item's own.
                li.SubItems.Add(DataGridRow(ColName), li.ForeColor, If(IsColumnChanged, Color.Orange, li.BackColor), li.Font)

            Next

            li.Tag = DataGridRow(ColNames.FirstName)

            ' The item is ticked only when the Active column holds exactly "Y".
            li.Checked = DataGridRow("Active") = "Y"

            ' Alternate rate cells, and then allowance cells, are appended after the heading
            ' columns only when the payroll format supports them. Each uses the same changed-cell
            ' check, matched on its own column name.
            If PayrollFormatSupportsAltRates() Then
                For i As Integer = 0 To mAltRates.Count - 1
                    Dim IsColumnChanged As Boolean = False

                    If Status = ColNames.Uploaded Then
                        If ColsChanged.ContainsKey(key) Then
                            If ColsChanged(key).Contains(mAltRates(i)) Then
                                IsColumnChanged = True
                            End If
                        End If

                    End If

                    li.SubItems.Add(DataGridRow(mAltRates(i)), li.ForeColor, If(IsColumnChanged, Color.Orange, li.BackColor), li.Font)
                Next
            End If

            If PayrollFormatSupportsAllowances() Then
                For i As Integer = 0 To mAllowances.Count - 1
                    Dim IsColumnChanged As Boolean = False

                    If Status = ColNames.Uploaded Then
                        If ColsChanged.ContainsKey(key) Then
                            If ColsChanged(key).Contains(mAllowances(i)) Then
                                IsColumnChanged = True
                            End If
                        End If

                    End If

                    li.SubItems.Add(DataGridRow(mAllowances(i)), li.ForeColor, If(IsColumnChanged, Color.Orange, li.BackColor), li.Font)
                Next
            End If

            'How to find out the state of the different items
            Select Case Status
                ' A status that matches none of the four names leaves the built item out of every
                ' list.
                Case modRosterEnums.ColNames.OKToCreate
                    nlvCreate.Items.Add(li)
                Case modRosterEnums.ColNames.Uploaded
                    nlvUpdate.Items.Add(li)
                Case modRosterEnums.ColNames.OKToDelete
                    nlvDelete.Items.Add(li)
                Case modRosterEnums.ColNames.Suspend
                    nlvInvalid.Items.Add(li)
            End Select

        End Sub


    End Class
End Namespace
