' Loads a DataTable of leave entries into a flex grid and prepares each row for display. The
' single routine rebinds the grid, hides several columns, and turns the date columns into
' formatted text. It then walks every data row to clean the employee name, flag entries whose
' start is not before their end, and check for public holiday overlap. It also checks for split
' shifts in the cost centre's shift templates and marks cost centres in departments the user
' cannot access. Row UserData collects the assembled leave text for later use by other form code.
Imports System.Data.SqlClient
Imports C1.C1Zip
Imports System.Data.Common
Imports WelroDex.WLCloudData.CloudStructures

Imports WelroDex.Extensions
Imports WelroDex.Branding
Imports WelroDex.Cloud.Extensions

Namespace WelroDex
Partial Public Class frmLeave
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' The caller's grid is rebuilt from scratch, so any rows, columns or data binding from a
   ''' previous load are discarded first.
   ''' </summary>
   Private Sub LoadLeaveGrid(ByRef oGrid As C1.Win.C1FlexGrid.C1FlexGrid, ByVal oData As DataTable)
      Dim Grid As C1.Win.C1FlexGrid.C1FlexGrid
      Dim LastRow As Integer
      Dim rowIndex As Integer
      Dim LeaveFrom As Object
      Dim LeaveTo As DateTime
      Dim LeaveText As String
      Dim FromText As String
      Dim ToText As String
      Dim phols As List(Of clPubHols.Entry)
      Dim CostCentre As String
      Dim oShiftTemplates As List(Of clStaffExt.clShiftTemplate)
      Dim sEmp As Object
      Dim NumDays As Long
      Dim nDay As Long
      Dim StartDate As DateTime
      Dim DayIndex As Integer
      Dim LastTemplate As Integer
      Dim nTemplate As Integer
      Dim FoundSplit As Boolean
      Dim oDepartments As List(Of String)
      Dim Department As String
      Dim CanAccess As Boolean

      Grid = oGrid

      Grid.DataSource = Nothing
      Grid.Rows.Count = 1
      Grid.Cols.Count = 40
      Grid.Cols.Fixed = 0
      Grid.Cols.Frozen = 1
      Grid.DataSource = Nothing
      Grid.Rows.Count = 1
      Grid.Cols(0).Caption = StringTable.StringTable.GetMessageText(750984)
      Grid.Cols(0).Name = StringTable.StringTable.GetMessageText(750984)
      Grid.Cols(0).DataType = GetType(DateTime)

      ' Binding happens before the Nothing check, so passing no table still leaves the grid
      ' emptied down to its header row.
      Grid.DataSource = oData
      If oData Is Nothing Then Exit Sub
      If Not TypeOf oData Is DataTable Then Exit Sub

      Grid.AutoSizeCols()
      Grid.Cols(0).Caption = StringTable.StringTable.GetMessageText(750984)
      Grid.Cols(0).Name = StringTable.StringTable.GetMessageText(750984)
      Grid.Cols(0).DataType = GetType(DateTime)
      Grid.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.Cell
      Grid.Cols(StringTable.StringTable.GetMessageText(67428)).Visible = False
      Grid.Cols(StringTable.StringTable.GetMessageText(43298)).Visible = False
      Grid.Cols("CostCentre").Visible = False
      Grid.Cols(StringTable.StringTable.GetMessageText(770378)).Visible = False
      ' The date columns are switched to String because each row's dates are overwritten below
      ' with formatted text rather than DateTime values.
      Grid.Cols("DateFrom").DataType = GetType(String)
      Grid.Cols("DateTo").DataType = GetType(String)
      Grid.Cols("EmpName").Style.WordWrap = True

      ' Creating the style only when it is missing lets this routine run repeatedly on the same
      ' grid without adding duplicate styles.
      If Not Grid.Styles.Contains(StringTable.StringTable.GetMessageText(688786)) Then
         Grid.Styles.Add(StringTable.StringTable.GetMessageText(688786), StringTable.StringTable.GetMessageText(32746)).BackColor = Color.OrangeRed
      End If

      ' Format the rows
      LastRow = Grid.Rows.Count - 1
      ' Row 0 is the header, so data rows run from 1 to Rows.Count - 1; an empty table skips the
      ' loop entirely.
      For rowIndex = 1 To LastRow
         ' DBNull names become empty strings so the CStr and ToString calls that follow cannot
         ' fail on them.
         If IsDBNull(Grid(rowIndex, "EmpName")) Then
            Grid(rowIndex, "EmpName") = ""
         End If

         If Not String.IsNullOrEmpty(CStr(Grid(rowIndex, "EmpName"))) Then
            'Remove the html codes from the grid so they do not show
            Grid(rowIndex, "EmpName") = Replace(Grid(rowIndex, "EmpName").ToString, StringTable.StringTable.GetMessageText(12504), StringTable.StringTable.GetMessageText(12150))
            Grid(rowIndex, "EmpName") = Grid(rowIndex, "EmpName").ToString.Replace(StringTable.StringTable.GetMessageText(770396), StringTable.StringTable.GetMessageText(12150))
            Grid(rowIndex, "EmpName") = Replace(Grid(rowIndex, "EmpName").ToString, StringTable.StringTable.GetMessageText(70422), StringTable.StringTable.GetMessageText(12150))
            Grid(rowIndex, "EmpName") = modSportal.StripTags(Grid(rowIndex, "EmpName").ToString)
            Grid.SetCellStyle(rowIndex, Grid.Cols(StringTable.StringTable.GetMessageText(770410)).Index, Grid.Styles(StringTable.StringTable.GetMessageText(666260)))
            Grid.SetCellStyle(rowIndex, Grid.Cols(StringTable.StringTable.GetMessageText(272256)).Index, Grid.Styles(StringTable.StringTable.GetMessageText(666260)))

            ' Names are shortened only when they span more than five LF-separated lines and also
            ' exceed 200 characters; they are cut to 200 characters with " ..." appended.
            If Grid(rowIndex, "EmpName").ToString.Split(vbLf).Length > 5 Then
               sEmp = Grid(rowIndex, "EmpName")
               If Len(sEmp) > 200 Then
                  Grid(rowIndex, "EmpName") = Strings.Left(CStr(sEmp), 200) & " ..."
               End If
            End If
         End If

         ' Both dates are read as DateTime and their Kind is set to Unspecified before formatting.
         ' A DateFrom or DateTo cell that cannot be converted by CDate raises an error here.
         LeaveFrom = Grid(rowIndex, "DateFrom")
         LeaveFrom = DateTime.SpecifyKind(CDate(LeaveFrom), DateTimeKind.Unspecified)
         LeaveTo = CDate(Grid(rowIndex, "DateTo"))
         LeaveTo = DateTime.SpecifyKind(LeaveTo, DateTimeKind.Unspecified)
         Grid(rowIndex, "DateFrom") = Format(LeaveFrom, StringTable.StringTable.GetMessageText(770462))
         Grid(rowIndex, "DateTo") = Format(LeaveTo, StringTable.StringTable.GetMessageText(770462))
         Grid.Rows(rowIndex).UserData = ""
         LeaveText = ""

         ' FromText and ToText are kept separately because the day-count and weekday logic below
         ' parses them back with CDate.
         FromText = Format(LeaveFrom, StringTable.StringTable.GetMessageText(17108))
         ToText = Format(LeaveTo, StringTable.StringTable.GetMessageText(17108))

         ' An entry whose start is at or after its end gets a built message prefixed to the
         ' cleaned employee name. That message also seeds LeaveText for the holiday check.
         If LeaveFrom >= LeaveTo Then
            LeaveText = StringTable.StringTable.GetMessageText(770508) & Format(LeaveFrom, StringTable.StringTable.GetMessageText(770462)) & StringTable.StringTable.GetMessageText(770546) & Format(LeaveTo, StringTable.StringTable.GetMessageText(770462)) & StringTable.StringTable.GetMessageText(770608)
            Grid(rowIndex, "EmpName") = Trim(modSportal.StripTags(Grid(rowIndex, "EmpName").ToString))
            Grid(rowIndex, "EmpName") = LeaveText + StringTable.StringTable.GetMessageText(12150) + Grid(rowIndex, "EmpName")
            Grid.SetCellStyle(rowIndex, Grid.Cols(StringTable.StringTable.GetMessageText(770410)).Index, Grid.Styles(StringTable.StringTable.GetMessageText(666260)))
            Grid.SetCellStyle(rowIndex, Grid.Cols(StringTable.StringTable.GetMessageText(272256)).Index, Grid.Styles(StringTable.StringTable.GetMessageText(666260)))
         End If

         'Check if any Public Holidays overlap this leave entry
         phols = New List(Of clPubHols.Entry)
         ' Rows that overlap a public holiday are shown only when chkcomplex is ticked. Their
         ' LeaveText is kept in the row's UserData, which was reset to empty for every row above.
         If modSportal.PHolOverlap(FromText, ToText, LeaveText, phols, True) Then
            If chkcomplex.Checked Then
               Grid.Rows(rowIndex).Visible = True
            Else
               Grid.Rows(rowIndex).Visible = False
            End If

            'Used to store the full Leave Entry
            Grid.Rows(rowIndex).UserData = LeaveText
         End If

         CostCentre = CStr(Grid(rowIndex, "CostCentre"))
         oShiftTemplates = New List(Of clStaffExt.clShiftTemplate)

         ' The site setting decides which source supplies shift templates for the row's cost
         ' centre.
         If _comodFiles.SiteSettings.LeaveTemplate.Use Then
            oShiftTemplates = App.RosterHelpers.BuildShiftTemplates(CostCentre)
         Else
            oShiftTemplates = RosterRules2.StaffRosterHelpers.GetStaffShiftTemplates(CostCentre)
         End If

         If oShiftTemplates.Count > 0 Then
            ' The day loop is inclusive of both ends. A Friday-to-Monday entry gives NumDays = 3,
            ' so nDay 0..3 checks Friday, Saturday, Sunday and Monday.
            NumDays = DateDiff(DateInterval.Day, CDate(FromText), CDate(ToText), FirstDayOfWeek.Monday, FirstWeekOfYear.Jan1)
            FoundSplit = False
            For nDay = 0 To NumDays
               StartDate = CDate(FromText)
               ' Weekday with Sunday as first day returns 1..7, so subtracting 1 gives 0 for
               ' Sunday through 6 for Saturday, the index into each template's Days.
               DayIndex = Weekday(StartDate.AddDays(nDay), FirstDayOfWeek.Sunday) - 1
               LastTemplate = oShiftTemplates.Count - 1
               For nTemplate = 0 To LastTemplate
                  ' The first template with splits on any covered day appends the split text once.
                  ' FoundSplit then ends both loops, so later days and templates are not checked.
                  If oShiftTemplates(nTemplate).Days(DayIndex).Splits.Count > 0 Then
                     LeaveText = LeaveText & StringTable.StringTable.GetMessageText(770750)
                     Grid.Rows(rowIndex).UserData = LeaveText
                     FoundSplit = True
                     Exit For
                  End If
               Next
               If FoundSplit Then Exit For
            Next
         End If

         If GetRestrictDepartments(_comodFiles.Access) Then
            ' Departments are checked only when restriction is on and the staff member is found.
            If GetStaffIndex(App.RosterHelpers.CurrentStaff, CostCentre, True) >= 0 Then
               oDepartments = RosterRules2.StaffRosterHelpers.GetStaffDepartments(Cloud.Session.modSession.Username, CostCentre)
               CanAccess = False

               For Each Department In oDepartments
                  If _comodMain.CheckUserAccessCanAccessDepartment(_comodFiles.Access, _comodFiles.Access.LoggedInUserIndex, IsSystemEngineerAccess(_comodFiles.Access), Department, App.RosterHelpers.DefaultSiteName) Then
                     CanAccess = True
                     Exit For
                  End If
               Next

               ' The marker is stored as cell UserData on the CostCentre column, which is hidden,
               ' so it does not change what the user sees.
               If Not CanAccess Then
                  Grid.SetUserData(rowIndex, Grid.Cols("CostCentre").Index, StringTable.StringTable.GetMessageText(770896))
               End If
            End If
         End If
      Next

      System.Threading.Thread.Sleep(5)
      Grid.AutoSizeCols()
      ' The name column gets a fixed width after autosizing so that word wrap and AutoSizeRows
      ' grow rows vertically rather than widening the column.
      Grid.Cols("EmpName").Width = 250
      Grid.AutoSizeRows()
      ' This clears only the local reference; oGrid itself is not reassigned, so the caller keeps
      ' its grid.
      Grid = Nothing
   End Sub


End Class
End Namespace
