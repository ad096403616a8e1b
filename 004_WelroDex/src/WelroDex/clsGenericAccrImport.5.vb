' Imports staff accrual values from the loaded grid Finalgrid into AccrualInfo, a dictionary keyed
' by staff code whose values are lists of clsGenericAccrualInfo. Unmatched staff rows go to
' ErrorList as text. It first finds the identifying columns by comparing each fileMapping ID
' entry's designer button text with looked-up labels. It then reads the grid in one of two
' layouts. In the horizontal layout each visible row is one staff member with accruals in fixed
' columns. In the other layout each staff member owns a block of rows holding accrual name and
' value pairs. Staff codes come from GetWLStaffCodeFromPayRollCode or
' GetWlStaffCodeFromNameandDOB, chosen by fileMapping.FindstaffUsing.
Namespace WelroDex
Partial Public Class clsGenericAccrImport

  ''' <summary>
  ''' Returns True only when ErrorList holds no entries after the pass; ErrorList is not cleared
  ''' here, so entries added before the call also make the result False. For each staff code the
  ''' method replaces that code's accrual list in AccrualInfo with the values read in this call.
  ''' </summary>
  Public Function LoadAccrualValues() As Boolean

    ' A column index stays -1 when no ID entry in the mapping matches its label. The location,
    ' date and DOB columns are tested with >= 0 before they are read.
    Dim xFixedIDCol As Integer = -1
    Dim xFirstNameCol As Integer = -1
    Dim xSurnameCol As Integer = -1
    Dim xDOBCol As Integer = -1
    Dim xLocCol As Integer = -1
    Dim xDatesCol As Integer = -1
    Dim xSurnameCommaFirstCol As Integer = -1
    Dim xFirstSpaceSurnameCol As Integer = -1

    ' The location label is compared case-insensitively below, while the date label is compared
    ' exactly.
    Dim LocationButtonText As String = LookupString(25294)
    Dim DateButtonText As String = LookupString(25338)

    Dim xID As Integer
    Dim xRow As Integer
    Dim xCol As Integer
    Dim xStore As Integer
    Dim xHeaderCol As Integer
    Dim xNextCol As Integer

    Dim ListOfLocations As List(Of String)
    Dim LocationKey As String
    Dim RowLocation As String

    Dim WLStaffCode As String
    Dim StaffInfo As String
    Dim EditDate As Nullable(Of DateTime)

    Dim PayrollCode As String
    Dim xHeaderValue As String
    Dim xNextValue As String

    Dim xFirstNameStr As String
    Dim xSurnameStr As String
    Dim xFullNameStr As String
    Dim ThisDate As DateTime
    Dim xDOBStr As String

    Dim XFirstNameStr2, XsurnameStr2 As String
    Dim xFullNameStr2 As String
    Dim xCellStr As String
    Dim xDateStr2 As String
    Dim xSpacePos As Integer

    Dim xPayrollCodeStr As String

    Dim xFirstName3, xSurname3, xDateStr3, xFullName3 As String

    Dim NewAccrual As clsGenericAccrualInfo
    Dim RowAccrualValue As Double

    Dim ErrorMsg As String
    Dim RowText As String
    Dim LastColToShow As Integer

    Dim CurrentRow As Integer
    Dim xIDCol As Integer
    Dim StaffCode As String
    Dim StaffDesc As String
    Dim PayrollCodeStr As String
    Dim FirstNameStr, SurnameStr, FullNameStr, DOBStr As String
    Dim CommaFirstName, CommaSurname, CommaDateStr, CommaFullName As String
    Dim PayrollNameStr As String
    Dim SpaceDateStr, SpaceFullName, SpaceFirstName, SpaceSurname As String

    Dim LastStaffRow As Integer
    Dim HeaderText As String
    Dim HasHeaderAccrual As Boolean
    Dim FoundRow As Integer
    Dim xSearchRow, FirstSearchCol, LastSearchCol, xSearchCol As Integer
    Dim LastSameRow As Integer
    Dim IDValue As String
    Dim xNextRow As Integer
    Dim NameCol, ValueCol As Integer
    Dim xAccr As Integer
    Dim xAccrRow As Integer
    Dim AccrText As String
    Dim RowAccrual As clsGenericAccrualInfo
    Dim RowValue As Double
    Dim ErrorText As String
    Dim StaffRow As Integer

    'find the columns of the identifying fields
    If True Or fileMapping.FindstaffUsing = clsFileMapping.eHowToFindStaff.By_ExternalPayrollCode Then
      ' Every ID entry is tested against every label, so a later entry with the same label
      ' overwrites an earlier column. Two different labels both set xFixedIDCol, and whichever of
      ' them appears later in IDList wins.
      For xID = 0 To fileMapping.IDList.Count - 1
        If fileMapping.IDList(xID).DesignerButtonText.ToLower() = LocationButtonText.ToLower() Then
          xLocCol = fileMapping.IDList(xID).ColNum
        End If
        If fileMapping.IDList(xID).DesignerButtonText = DateButtonText Then
          xDatesCol = fileMapping.IDList(xID).ColNum
        End If
        If fileMapping.IDList(xID).DesignerButtonText.ToLower() = LookupString(25382).ToLower() Then
          xFixedIDCol = fileMapping.IDList(xID).ColNum
        End If
        If fileMapping.IDList(xID).DesignerButtonText.ToLower() = StringResources2.StringTable.GetMessageText(25410).ToLower() Then
          xFirstNameCol = fileMapping.IDList(xID).ColNum
        End If
        If fileMapping.IDList(xID).DesignerButtonText.ToLower() = LookupString(25432).ToLower() Then
          xSurnameCol = fileMapping.IDList(xID).ColNum
        End If
        If fileMapping.IDList(xID).DesignerButtonText.ToLower() = StringResources2.StringTable.GetMessageText(25450).ToLower() Then
          xDOBCol = fileMapping.IDList(xID).ColNum
        End If
        If fileMapping.IDList(xID).DesignerButtonText.ToLower() = LookupString(25480).ToLower() Then
          xSurnameCommaFirstCol = fileMapping.IDList(xID).ColNum
        End If
        If fileMapping.IDList(xID).DesignerButtonText.ToLower() = LookupString(25520).ToLower() Then
          xFixedIDCol = fileMapping.IDList(xID).ColNum
        End If
        If fileMapping.IDList(xID).DesignerButtonText.ToLower() = LookupString(25584).ToLower() Then
          xFirstSpaceSurnameCol = fileMapping.IDList(xID).ColNum
        End If
      Next
    End If

    If fileMapping.DataOrientation = clsFileMapping.eDataOrientation.Horizontal Then
      'one row per staff member

      ListOfLocations = New List(Of String)

      'locations of the site being imported
      If xLocCol >= 0 Then
        ' Each location key joins a store mapping's MeridianLocation and Prefix with a looked-up
        ' separator, for stores whose SiteName equals SiteCodeForImport. If StoreMapping is
        ' Nothing or no store matches, the list stays empty and every row is skipped at the
        ' location check.
        If mGlobalSettings.StoreMapping IsNot Nothing Then
          For xStore = 0 To mGlobalSettings.StoreMapping.Count - 1
            If mGlobalSettings.StoreMapping(xStore).SiteName = SiteCodeForImport Then
              LocationKey = ""
              LocationKey = mGlobalSettings.StoreMapping(xStore).MeridianLocation
              LocationKey = LocationKey & LookupString(12144) & mGlobalSettings.StoreMapping(xStore).Prefix
              ListOfLocations.Add(LocationKey)
            End If
          Next
        End If
      End If

      ' Data starts on the row after the last column-heading row. Hidden rows are ignored.
      For xRow = fileMapping.LastRowOfColHeadings + 1 To Finalgrid.Rows.Count - 1
        If Finalgrid.Rows(xRow).Visible Then

          ' These three values are reset for each row so a code, description or date from the
          ' previous row cannot carry over.
          WLStaffCode = ""
          StaffInfo = ""
          EditDate = Nothing

          If xLocCol >= 0 Then
            RowLocation = CStr(Finalgrid(xRow, xLocCol))
            ' The row's location text must equal one of the keys exactly, because List.Contains
            ' uses case-sensitive string equality.
            If Not ListOfLocations.Contains(RowLocation) Then
              Continue For
            End If
          End If

          If xDatesCol >= 0 Then
            ' When a date column is mapped, its value becomes the start date of every accrual on
            ' this row, in place of EffectiveFromDate.
            EditDate = CDate(Finalgrid(xRow, xDatesCol))
          End If

          Select Case fileMapping.FindstaffUsing

            Case clsFileMapping.eHowToFindStaff.By_ExternalPayrollCode
              PayrollCode = ""
              PayrollCode = CStr(Finalgrid(xRow, xFixedIDCol))
              ' An empty payroll code leaves StaffInfo empty, so the row is skipped below without
              ' an error entry.
              If PayrollCode Is Nothing Then
                PayrollCode = ""
              End If
              If PayrollCode <> "" Then
                StaffInfo = LookupString(25622) & PayrollCode
                If xLocCol < 0 Then
                  WLStaffCode = GetWLStaffCodeFromPayRollCode(PayrollCode, "", "")
                Else
                  ' Row 0 is searched for a heading that, once upper-cased, equals
                  ' LookupString(25656). That cell and the cell to its right are passed to the
                  ' payroll lookup. If the lookup with them finds nothing, it is retried without
                  ' them. If no heading matches, xNextCol stays -1 and only the plain lookup runs.
                  xHeaderCol = -1
                  xNextCol = -1
                  For xHeaderCol = 0 To Finalgrid.Cols.Count - 1
                    If Finalgrid(0, xHeaderCol).ToString().ToUpper() = LookupString(25656) Then
                      xNextCol = xHeaderCol + 1
                      Exit For
                    End If
                  Next
                  If xNextCol > 0 Then
                    xHeaderValue = CStr(Finalgrid(xRow, xHeaderCol))
                    xNextValue = CStr(Finalgrid(xRow, xNextCol))
                    WLStaffCode = GetWLStaffCodeFromPayRollCode(PayrollCode, xHeaderValue, xNextValue)
                    If WLStaffCode = "" Then
                      WLStaffCode = GetWLStaffCodeFromPayRollCode(PayrollCode, "", "")
                    End If
                  Else
                    WLStaffCode = GetWLStaffCodeFromPayRollCode(PayrollCode, "", "")
                  End If
                End If
              End If

            Case clsFileMapping.eHowToFindStaff.By_Surname_First_Name
              xDOBStr = ""
              xFirstNameStr = CStr(Finalgrid(xRow, xFirstNameCol))
              xSurnameStr = CStr(Finalgrid(xRow, xSurnameCol))
              xFullNameStr = xFirstNameStr & LookupString(4832) & xSurnameStr
              ThisDate = Now
              xDOBStr = ThisDate.ToString()
              ' Without a DOB column, the current date and time is formatted to text and parsed
              ' back by CDate, so a date of birth is always supplied.
              If xDOBCol >= 0 Then
                xDOBStr = CStr(Finalgrid(xRow, xDOBCol))
              End If
              StaffInfo = LookupString(25674) & xFirstNameStr
              StaffInfo = StaffInfo & LookupString(25702) & xSurnameStr
              StaffInfo = StaffInfo & StringResources2.StringTable.GetMessageText(25728) & xDOBStr.ToString()
              WLStaffCode = GetWlStaffCodeFromNameandDOB(xFirstNameStr, xSurnameStr, xFullNameStr, CDate(xDOBStr))

            ' The surname and first name share one cell. When the cell contains
            ' LookupString(21468), it is split on the comma: "Surname, Given" gives surname
            ' "Surname" and first name "Given". Otherwise the text before the first
            ' LookupString(4832) becomes the surname and the text after it becomes the first name.
            ' With neither present, the first name is empty.
            Case clsFileMapping.eHowToFindStaff.By_Surname_Comma_First_Name
              Try
                XFirstNameStr2 = CStr(Finalgrid(xRow, xSurnameCommaFirstCol))
                xFullNameStr2 = ""
                xCellStr = XFirstNameStr2
                If XFirstNameStr2 <> "" Then
                  XsurnameStr2 = CStr(Finalgrid(xRow, xSurnameCommaFirstCol))
                  XsurnameStr2 = Trim(XsurnameStr2)
                  If XsurnameStr2.Contains(LookupString(21468)) Then
                    XsurnameStr2 = XsurnameStr2.Split(New Char() {","c})(0).Trim()
                    XFirstNameStr2 = Trim(XFirstNameStr2.Split(New Char() {","c})(1))
                  Else
                    xSpacePos = InStr(XsurnameStr2, LookupString(4832))
                    If xSpacePos > 0 Then
                      XFirstNameStr2 = Trim(Mid(XsurnameStr2, xSpacePos + 1))
                      XsurnameStr2 = Left(XsurnameStr2, xSpacePos - 1).Trim()
                    Else
                      XFirstNameStr2 = ""
                    End If
                  End If
                  xFullNameStr2 = XFirstNameStr2 & LookupString(4832) & XsurnameStr2
                  StaffInfo = StringResources2.StringTable.GetMessageText(25674) & XFirstNameStr2
                  StaffInfo = StaffInfo & StringResources2.StringTable.GetMessageText(25702) & XsurnameStr2
                  xDateStr2 = CStr(Now)
                  WLStaffCode = GetWlStaffCodeFromNameandDOB(XFirstNameStr2, XsurnameStr2, xFullNameStr2, CDate(xDateStr2))
                  ' The second attempt passes the raw cell text as the full name, in case the
                  ' lookup stores names in the file's own form.
                  If WLStaffCode = "" Then
                    WLStaffCode = GetWlStaffCodeFromNameandDOB(XFirstNameStr2, XsurnameStr2, xCellStr, CDate(xDateStr2))
                  End If
                End If
              Catch ex As Exception
              End Try

            Case clsFileMapping.eHowToFindStaff.By_ExternalPayrollCode_Surname_Comma_First_Name
              xPayrollCodeStr = ""
              xPayrollCodeStr = CStr(Finalgrid(xRow, xFixedIDCol))
              ' When the cell contains LookupString(4832), only the text before the first space
              ' character is kept as the payroll code. For example, "1234 rest" gives "1234".
              If xPayrollCodeStr IsNot Nothing Then
                If xPayrollCodeStr.Contains(LookupString(4832)) Then
                  xPayrollCodeStr = xPayrollCodeStr.Split(New Char() {" "c})(0)
                End If
              End If
              StaffInfo = StringResources2.StringTable.GetMessageText(25622) & xPayrollCodeStr
              WLStaffCode = GetWLStaffCodeFromPayRollCode(xPayrollCodeStr, "", "")

            Case clsFileMapping.eHowToFindStaff.By_FirstName_Space_Surname
              xFirstName3 = ""
              xSurname3 = ""
              xDateStr3 = ""
              xFullName3 = CStr(Finalgrid(xRow, xFirstSpaceSurnameCol))
              xFirstName3 = CStr(Finalgrid(xRow, xFirstSpaceSurnameCol))
              ' The surname is the text after the last LookupString(4832). If there is none,
              ' InStrRev returns 0, Mid starts at position 1, the whole cell becomes the surname,
              ' and the first name ends up empty. Replace removes every occurrence of the surname
              ' text, including any inside the first name.
              xSurname3 = Mid(xFirstName3, InStrRev(xFirstName3, LookupString(4832)) + 1).Trim()
              xFirstName3 = Trim(Replace(xFirstName3, xSurname3, ""))
              StaffInfo = LookupString(25674) & xFirstName3
              StaffInfo = StaffInfo & LookupString(25702) & xSurname3
              xDateStr3 = CStr(Now)
              WLStaffCode = GetWlStaffCodeFromNameandDOB(xFirstName3, xSurname3, xFullName3, CDate(xDateStr3))

          End Select

          ' No match is reported only when a description was built. The report holds the grid row
          ' index and heading=value pairs for columns 0 to 5, skipping columns whose heading
          ' contains LookupString(25834), with a break added after columns 2 and 4.
          If WLStaffCode = "" Then
            'staff member not found
            If StaffInfo <> "" Then
              ErrorMsg = StringResources2.StringTable.GetMessageText(25746) & xRow.ToString() & LookupString(25764)
              ErrorMsg = ErrorMsg & StringResources2.StringTable.GetMessageText(25774) & StaffInfo
              RowText = ""
              LastColToShow = Finalgrid.Cols.Count - 1
              If LastColToShow > 5 Then
                LastColToShow = 5
              End If
              For xCol = 0 To LastColToShow
                Try
                  If Not Finalgrid(0, xCol).ToString().ToLower().Contains(LookupString(25834)) Then
                    RowText &= StringResources2.StringTable.GetMessageText(12144) + Finalgrid(0, xCol) & LookupString(25846) & Finalgrid(xRow, xCol)
                    If xCol > 0 And xCol Mod 2 = 0 Then
                      RowText &= StringResources2.StringTable.GetMessageText(4824)
                    End If
                  End If
                Catch ex As Exception
                End Try
              Next
              ErrorMsg = ErrorMsg & LookupString(4824) & RowText
              ErrorList.Add(ErrorMsg)
            End If
          Else
            ' The list is cleared even when it already existed. If the same staff code appears on
            ' several rows, only the last row's accruals remain.
            If Not AccrualInfo.ContainsKey(WLStaffCode) Then
              AccrualInfo.Add(WLStaffCode, New List(Of clsGenericAccrualInfo))
            End If
            AccrualInfo(WLStaffCode).Clear()

            ' A mapped column contributes a value only when it lies inside the grid, its cell is
            ' non-blank, and its designer button name does not start with LookupString(25254).
            ' Skipped columns add nothing to the list.
            For Each ColPair As ColCodePair In fileMapping.AccrualInfo
              NewAccrual = New clsGenericAccrualInfo
              RowAccrualValue = 0
              If ColPair.ColNum <= Finalgrid.Cols.Count - 1 Then
                If Finalgrid(xRow, ColPair.ColNum) IsNot Nothing Then
                  If Not String.IsNullOrEmpty(Trim(Finalgrid(xRow, ColPair.ColNum).ToString())) Then
                    If Not ColPair.DesignerButtonName.StartsWith(LookupString(25254)) Then
                      RowAccrualValue = ConvertToDouble(_textSanitizer, Trim(Finalgrid(xRow, ColPair.ColNum).ToString()))
                      ' The number is formatted with the LookupString(4932) pattern and parsed
                      ' back, so the stored value carries only the precision that pattern keeps.
                      NewAccrual.AccrualValue = CDbl(Format(RowAccrualValue, LookupString(4932)))
                      NewAccrual.BridaToAccrualCode = ColPair.AccrualName
                      NewAccrual.FileAccrualtext = ColPair.ColName
                      If Not EditDate.HasValue Then
                        NewAccrual.StartDate = EffectiveFromDate
                      Else
                        NewAccrual.StartDate = EditDate
                      End If
                      AccrualInfo(WLStaffCode).Add(NewAccrual)
                    End If
                  End If
                End If
              End If
            Next
          End If

        End If
      Next

    Else
      'each staff member has a block of rows

      CurrentRow = fileMapping.LastRowOfColHeadings + 1
      ' xIDCol is set only by the payroll-code and comma-name cases, and it is used below to find
      ' where a staff block ends. For the other cases it stays -1.
      xIDCol = -1

      ' CurrentRow moves forward both through the block-end logic, which sets it to the block's
      ' last row, and through the increment at NextRow.
      Do While CurrentRow <= Finalgrid.Rows.Count - 1

        If Finalgrid.Rows(CurrentRow).Visible Then

          StaffCode = ""
          StaffDesc = ""

          Select Case fileMapping.FindstaffUsing

            Case clsFileMapping.eHowToFindStaff.By_ExternalPayrollCode
              PayrollCodeStr = ""
              PayrollCodeStr = CStr(Finalgrid(CurrentRow, xFixedIDCol))
              StaffDesc = LookupString(25622) & PayrollCodeStr
              xIDCol = xFixedIDCol
              StaffCode = GetWLStaffCodeFromPayRollCode(PayrollCodeStr, "", "")

            Case clsFileMapping.eHowToFindStaff.By_Surname_First_Name
              FirstNameStr = CStr(Finalgrid(CurrentRow, xFirstNameCol))
              SurnameStr = CStr(Finalgrid(CurrentRow, xSurnameCol))
              FullNameStr = FirstNameStr & StringResources2.StringTable.GetMessageText(4832) & SurnameStr
              DOBStr = CStr(Now)
              If xDOBCol >= 0 Then
                DOBStr = CStr(Finalgrid(CurrentRow, xDOBCol))
              End If
              StaffDesc = LookupString(25674) & FirstNameStr
              StaffDesc = StaffDesc & LookupString(25702) & SurnameStr
              StaffDesc = StaffDesc & LookupString(25728) & DOBStr.ToString()
              ' Rows where either name is blank jump to NextRow without an error entry. This lets
              ' the block's accrual rows pass through when they are reached directly.
              If FirstNameStr Is Nothing And SurnameStr Is Nothing Then
                GoTo NextRow
              End If
              If Trim(FirstNameStr) <> "" And Trim(SurnameStr) <> "" Then
                StaffCode = GetWlStaffCodeFromNameandDOB(FirstNameStr, SurnameStr, FullNameStr, CDate(DOBStr))
              Else
                GoTo NextRow
              End If

            Case clsFileMapping.eHowToFindStaff.By_Surname_Comma_First_Name
              CommaFirstName = ""
              CommaSurname = ""
              CommaDateStr = ""
              xIDCol = xSurnameCommaFirstCol
              Try
                CommaFirstName = CStr(Finalgrid(CurrentRow, xSurnameCommaFirstCol))
                If CommaFirstName Is Nothing Then
                  CommaFirstName = ""
                End If
                ' A cell consisting only of repeats of LookupString(25222) or LookupString(23088)
                ' is treated as empty.
                If Replace(CommaFirstName, LookupString(25222), "") = "" Then
                  CommaFirstName = ""
                End If
                If Replace(CommaFirstName, LookupString(23088), "") = "" Then
                  CommaFirstName = ""
                End If
                CommaFirstName = CommaFirstName.Trim()
                CommaFullName = ""
                If CommaFirstName IsNot Nothing Then
                  If CommaFirstName <> "" Then
                    CommaSurname = CStr(Finalgrid(CurrentRow, xSurnameCommaFirstCol))
                    CommaSurname = CommaSurname.Trim()
                    ' A non-empty cell without LookupString(21468) is not treated as a staff row
                    ' and is skipped without an error entry.
                    If Not CommaSurname.Contains(StringResources2.StringTable.GetMessageText(21468)) Then
                      GoTo NextRow
                    End If
                    If Replace(CommaSurname, StringResources2.StringTable.GetMessageText(25222), "") = "" Then
                      CommaSurname = ""
                    End If
                    If Replace(CommaSurname, StringResources2.StringTable.GetMessageText(23088), "") = "" Then
                      CommaSurname = ""
                    End If
                    If CommaSurname.Contains(LookupString(21468)) Then
                      CommaSurname = Trim(CommaSurname.Split(New Char() {","c})(0))
                      CommaFirstName = CommaFirstName.Split(New Char() {","c})(1).Trim()
                    Else
                      CommaFirstName = ""
                    End If
                    CommaFullName = CommaFirstName & LookupString(4832) & CommaSurname
                    StaffDesc = LookupString(25674) & CommaFirstName
                    StaffDesc = StaffDesc & LookupString(25702) & CommaSurname
                    CommaDateStr = CStr(Now)
                    StaffCode = GetWlStaffCodeFromNameandDOB(CommaFirstName, CommaSurname, CommaFullName, CDate(CommaDateStr))
                  End If
                End If
              Catch ex As Exception
              End Try

            Case clsFileMapping.eHowToFindStaff.By_ExternalPayrollCode_Surname_Comma_First_Name
              PayrollNameStr = ""
              PayrollNameStr = CStr(Finalgrid(CurrentRow, xFixedIDCol))
              xIDCol = xFixedIDCol
              ' The raw payroll cell is written to the console before it is checked.
              Console.WriteLine(PayrollNameStr)
              If String.IsNullOrEmpty(PayrollNameStr) Then
                GoTo NextRow
              End If
              StaffDesc = StringResources2.StringTable.GetMessageText(25622) & PayrollNameStr
              ' Only the text before the first space character is used. A cell without
              ' LookupString(4832) gives an empty payroll code, although StaffDesc still shows the
              ' whole cell.
              If PayrollNameStr IsNot Nothing Then
                If PayrollNameStr.Contains(StringResources2.StringTable.GetMessageText(4832)) Then
                  PayrollNameStr = PayrollNameStr.Split(New Char() {" "c})(0)
                Else
                  PayrollNameStr = ""
                End If
              Else
                PayrollNameStr = ""
              End If
              StaffCode = GetWLStaffCodeFromPayRollCode(PayrollNameStr, "", "")

            Case clsFileMapping.eHowToFindStaff.By_FirstName_Space_Surname
              SpaceDateStr = ""
              SpaceFullName = CStr(Finalgrid(CurrentRow, xFirstSpaceSurnameCol))
              SpaceFirstName = CStr(Finalgrid(CurrentRow, xFirstSpaceSurnameCol))
              SpaceSurname = Trim(Mid(SpaceFirstName, InStrRev(SpaceFirstName, LookupString(4832)) + 1))
              SpaceFirstName = Trim(Replace(SpaceFirstName, SpaceSurname, ""))
              StaffDesc = StringResources2.StringTable.GetMessageText(25674) & SpaceFirstName
              StaffDesc = StaffDesc & LookupString(25702) & SpaceSurname
              SpaceDateStr = CStr(Now)
              StaffCode = GetWlStaffCodeFromNameandDOB(SpaceFirstName, SpaceSurname, SpaceFullName, CDate(SpaceDateStr))

          End Select

          ' StaffRow keeps the block's first row so the Catch below can resume scanning from the
          ' row after it.
          StaffRow = CurrentRow
          Try
            If StaffCode <> "" Then
              If Not AccrualInfo.ContainsKey(StaffCode) Then
                AccrualInfo.Add(StaffCode, New List(Of clsGenericAccrualInfo))
              End If

              'find the last row of this staff member's block
              LastStaffRow = Finalgrid.Rows.Count - 1
              ' A header accrual is any mapped pair whose AccrualName equals message 25854. When
              ' one exists, the block ends at the row holding that pair's heading text instead of
              ' at a change in the ID column.
              HeaderText = ""
              HasHeaderAccrual = False
              For Each HeaderPair As ColCodePair In fileMapping.AccrualInfo
                If HeaderPair.AccrualName = StringResources2.StringTable.GetMessageText(25854) Then
                  HasHeaderAccrual = True
                End If
              Next

              For Each AccrPair As ColCodePair In fileMapping.AccrualInfo
                ' DoEvents lets the window process messages during a long scan of the grid.
                Application.DoEvents()
                If HasHeaderAccrual Then
                  If AccrPair.AccrualName = LookupString(25854) Then
                    HeaderText = AccrPair.ColName
                    FoundRow = -1
                    ' The search starts below the staff row and covers the mapped column and its
                    ' neighbours on each side, clipped to the grid. For example, with CurrentRow
                    ' 10 and ColNum 3, columns 2 to 4 are searched from row 11. A match at row 15,
                    ' column 4 sets LastStaffRow to 15 and writes 4 to AccrPair.ColNum. If nothing
                    ' is found, LastStaffRow stays at the last grid row.
                    For xSearchRow = CurrentRow + 1 To Finalgrid.Rows.Count - 1
                      FirstSearchCol = AccrPair.ColNum
                      LastSearchCol = AccrPair.ColNum
                      If FirstSearchCol > 0 Then
                        FirstSearchCol = FirstSearchCol - 1
                      End If
                      If LastSearchCol < Finalgrid.Cols.Count - 1 Then
                        LastSearchCol = LastSearchCol + 1
                      End If
                      For xSearchCol = FirstSearchCol To LastSearchCol
                        If Finalgrid(xSearchRow, xSearchCol) = HeaderText Then
                          FoundRow = xSearchRow
                          AccrPair.ColNum = xSearchCol
                          Exit For
                        End If
                      Next
                      If FoundRow >= 0 Then
                        Exit For
                      End If
                    Next
                    If FoundRow < LastStaffRow Then
                      If FoundRow >= 0 Then
                        LastStaffRow = FoundRow
                        Exit For
                      End If
                    End If
                  End If
                ElseIf xIDCol >= 0 Then
                  ' Blank ID cells count as part of the same block. The first non-blank value that
                  ' differs ends it. Every path through this branch leaves the loop, so only the
                  ' first mapping pair is used here.
                  LastSameRow = Finalgrid.Rows.Count - 1
                  IDValue = CStr(Finalgrid(CurrentRow, xIDCol))
                  For xNextRow = CurrentRow + 1 To Finalgrid.Rows.Count - 1
                    If Not String.IsNullOrEmpty(CStr(Finalgrid(xNextRow, xIDCol))) Then
                      If CStr(Finalgrid(xNextRow, xIDCol)) <> IDValue Then
                        LastSameRow = xNextRow - 1
                        Exit For
                      End If
                    End If
                  Next
                  ' For example, with CurrentRow 10 and the ID changing at row 14, LastSameRow is
                  ' 13 and LastStaffRow becomes 14. When the ID never changes, LastStaffRow
                  ' becomes Rows.Count, so the block runs to the grid's end.
                  If LastSameRow < LastStaffRow Then
                    If LastSameRow >= 0 Then
                      LastStaffRow = LastSameRow + 1
                      Exit For
                    End If
                  End If
                  If LastSameRow >= 0 Then
                    If LastStaffRow = Finalgrid.Rows.Count - 1 Then
                      LastStaffRow = LastStaffRow + 1
                      Exit For
                    End If
                  Else
                    LastStaffRow = Finalgrid.Rows.Count
                    Exit For
                  End If
                End If
              Next

              ' Without a header accrual, the staff row itself also carries a name and value.
              ' Stepping back one row makes the read loop start on it: in the example above, rows
              ' 10 to 13 are read.
              If Not HasHeaderAccrual Then
                CurrentRow = CurrentRow - 1
              End If

              AccrualInfo(StaffCode).Clear()

              NameCol = 0
              ValueCol = 0
              ' The name and value columns come only from the first two mapping entries, chosen by
              ' AccrualName. A column stays 0 if neither entry matches. A mapping with fewer than
              ' two entries raises an exception, which the Catch records as an error.
              For xAccr = 0 To 1
                If fileMapping.AccrualInfo(xAccr).AccrualName = LookupString(25906) Then
                  NameCol = fileMapping.AccrualInfo(xAccr).ColNum
                End If
                If fileMapping.AccrualInfo(xAccr).AccrualName = StringResources2.StringTable.GetMessageText(25942) Then
                  ValueCol = fileMapping.AccrualInfo(xAccr).ColNum
                End If
              Next

              For xAccrRow = CurrentRow + 1 To LastStaffRow - 1
                AccrText = ""
                If Finalgrid(xAccrRow, NameCol) IsNot Nothing Then
                  AccrText = CStr(Finalgrid(xAccrRow, NameCol))
                  ' The name cell is matched against each pair's ColName, trimmed and without
                  ' regard to case. The first match adds one accrual, and a blank value cell gives
                  ' 0. In this layout the start date is always EffectiveFromDate.
                  For Each ValuePair As ColCodePair In fileMapping.AccrualInfo
                    If Trim(ValuePair.ColName.ToString().ToUpper()) = AccrText.ToString().ToUpper().Trim() Then
                      RowAccrual = New clsGenericAccrualInfo
                      RowValue = 0
                      If Not String.IsNullOrEmpty(Finalgrid(xAccrRow, ValueCol).ToString().Trim()) Then
                        RowValue = ConvertToDouble(_textSanitizer, Finalgrid(xAccrRow, ValueCol).ToString().Trim())
                      End If
                      RowAccrual.AccrualValue = CDbl(Format(RowValue, LookupString(4932)))
                      RowAccrual.BridaToAccrualCode = ValuePair.AccrualName
                      RowAccrual.FileAccrualtext = ValuePair.ColName
                      RowAccrual.StartDate = EffectiveFromDate
                      AccrualInfo(StaffCode).Add(RowAccrual)
                      Exit For
                    End If
                  Next
                End If
              Next

              ' Undoing the earlier offset leaves CurrentRow on the block's last row (13 in the
              ' example), so the increment at NextRow moves to the next staff row (14).
              If Not HasHeaderAccrual Then
                LastStaffRow = LastStaffRow - 1
              End If
              CurrentRow = LastStaffRow

            Else
              'staff member not found
              If StaffDesc <> "" Then
                ErrorText = LookupString(25746) & CurrentRow.ToString() & StringResources2.StringTable.GetMessageText(25764)
                ErrorText = ErrorText & LookupString(25774) & StaffDesc
                ErrorList.Add(ErrorText)
              End If
            End If
          Catch ex As Exception
            ' After a failure, scanning resumes on the row after the staff row. The error text
            ' includes the exception message.
            CurrentRow = StaffRow
            ErrorText = LookupString(25746) & StaffRow.ToString() & LookupString(25764)
            ErrorText = ErrorText & LookupString(25774) & StaffDesc & LookupString(4824) & ex.Message
            ErrorList.Add(ErrorText)
          End Try

        End If

' GoTo NextRow skips both the accrual read and the error entry for the current row.
NextRow:
        CurrentRow = CurrentRow + 1
      Loop

    End If

    ' The result reflects every error entry, including those added outside this call.
    Return ErrorList.Count = 0

  End Function


End Class
End Namespace
