' Turns roster submission data into clPrintData sections for printing. Process_Print_Notes adds a
' notes section covering one or two weeks to an existing clPrintData. It makes one row per dated
' note, and site-wide GarviDex settings choose how the notes are grouped. ConvertRosterData
' creates a new clPrintData and fills it through ConvertDataRosterByDay or BuildRosterPrintData,
' either once for the chosen departments or once for each department. It then sets an optional
' page footer and returns the object.
Imports WelroDex.modPrint

Namespace WelroDex
Partial Public Module modConvertToPrintableData

#Region "Notes"
    ''' <summary>
    ''' Every note row wraps against one width, measured once before the day loop. Each row height
    ''' is the measured text height plus 5, capped at 150. The section is added to PrintData only if
    ''' at least one row was produced.
    ''' </summary>
    Public Sub Process_Print_Notes(ByRef PrintData As clPrintData, ByVal StartDate As Date, ByVal subUse As clSubmitted, ByVal FullSiteName As String, ByVal IsWeekly As Boolean)

        Dim m As Integer
        Dim val2 As Integer
        Dim val3 As Integer

        Dim RowData As clPrintData.RowDetail
        Dim DayRow As clPrintData.RowDetail
        Dim RowGrp As clPrintData.RowDetail

        Dim HeaderRow As clPrintData.HeadingRowDetail

        Dim NoteText As String
        Dim DeptNote As String
        Dim DayNote As String
        Dim NotesOutput As String

        Dim NoteHeight As Integer
        Dim DayHeight As Integer
        Dim RowHeight As Integer

        Dim SizeOfText As SizeF
        Dim width As Integer

        'Set up the Starting Details
        Dim PartSection As clPrintData.SectionDetail
        ' The title's end date is StartDate plus 6 days when weekly, otherwise plus 13. A Monday
        ' start therefore ends on the following Sunday for a weekly roster, or on the Sunday after
        ' next for a fortnightly one.
        PartSection = New clPrintData.SectionDetail(String.Concat(
            FullSiteName,
            " - Roster - Week Commencing - ", Format(StartDate, "dd/MM/yyyy"), " to ", Format(IIf(IsWeekly, StartDate.AddDays(6), StartDate.AddDays(13)), "dd/MM/yyyy")),
        10, 28, 100)

        'Set the Heading Row
        With PartSection

            HeaderRow = New clPrintData.HeadingRowDetail(40, enumTextAlignment.MiddleCentre, 14, FontStyle.Bold)

            HeaderRow.Cells.AddText(StringTable.StringTable.GetMessageText(131624))
            HeaderRow.Cells.AddText(StringTable.StringTable.GetMessageText(245450))

            .HeadingRows.Add(HeaderRow)

        End With

        'Calculate the width:
        Dim dummyLabel As Label
        ' The Label exists only to supply a Graphics object for MeasureString. It is disposed
        ' right after, and only the measured size is kept.
        dummyLabel = New Label

        Using g As Graphics = dummyLabel.CreateGraphics(), f As New Font(StringTable.StringTable.GetMessageText(35834), 12, FontStyle.Regular)
            SizeOfText = g.MeasureString(StringTable.StringTable.GetMessageText(246386), f)
        End Using
        dummyLabel.Dispose()

        ' The width of the sample string at 12pt, rounded to an Integer by CInt, becomes the wrap
        ' width passed to measureStringHeight for every note row below.
        width = CInt(SizeOfText.Width)

        'Set up the Detail Rows
        For m = 0 To IIf(IsWeekly, 6, 13)

            ' m runs from 0 to 6 when weekly or 0 to 13 otherwise, one pass per day, and each row
            ' is dated StartDate plus m. Payroll bureau sites get one combined row per day. Other
            ' sites get day-note rows or per-department rows, depending on EndOfDayByDepartment.
            If GarviDex.ThisLocationIsPayrollBureau Then

                RowGrp = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                NotesOutput = ""

                ' Department notes for day m are read only when rawDeptNotes has an entry at that
                ' index. Blank notes are skipped, and the rest are joined with the <BR> marker,
                ' with no marker before the first.
                If subUse.rawDeptNotes IsNot Nothing AndAlso subUse.rawDeptNotes.Count > m Then
                    For val3 = 0 To subUse.rawDeptNotes(m).Count - 1
                        DeptNote = subUse.rawDeptNotes(m)(val3).Notes.Replace("<BR>", vbNewLine).Trim()
                        If DeptNote <> "" Then
                            NotesOutput &= If(NotesOutput = "", "", "<BR>")
                            NotesOutput = NotesOutput & DeptNote
                        End If
                    Next val3
                End If

                ' A non-blank day note is appended after the department notes under the same
                ' marker rule. For example, two department notes plus a day note give three parts
                ' separated by two markers.
                If subUse.DayNotes(m) IsNot Nothing AndAlso Trim(subUse.DayNotes(m)) <> "" Then
                    DayNote = Trim(subUse.DayNotes(m).Replace("<BR>", StringTable.StringTable.GetMessageText(246668)))
                    NotesOutput = NotesOutput & If(NotesOutput = "", "", "<BR>")
                    NotesOutput &= DayNote
                End If

                ' A day whose combined text is empty adds no row.
                If NotesOutput <> "" Then
                    RowGrp.Cells.AddText(Format(StartDate.AddDays(m), "dd/MM/yy"))
                    RowGrp.Cells.AddText(NotesOutput)
                    RowHeight = measureStringHeight(NotesOutput, width, Nothing) + 5
                    ' Tall rows are clamped. A measured height of 200 gives 205 and then 150,
                    ' while 40 gives 45.
                    RowGrp.Height = If(RowHeight > 150, 150, RowHeight)
                    PartSection.Rows.Add(RowGrp)
                End If

            ElseIf Not GarviDex.EndOfDayByDepartment Then

                ' When notes are not kept by department, only the day note is printed, giving at
                ' most one row per day.
                If subUse.DayNotes(m) IsNot Nothing AndAlso Trim(subUse.DayNotes(m)) <> "" Then
                    DayRow = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                    DayRow.Cells.AddText(Format(StartDate.AddDays(m), "dd/MM/yy"))
                    DayRow.Cells.AddText(subUse.DayNotes(m).Replace("<BR>", vbNewLine).Trim())
                    PartSection.Rows.Add(DayRow)
                    DayHeight = measureStringHeight(subUse.DayNotes(m).Replace("<BR>", vbNewLine).Trim(), width, Nothing) + 5
                    DayRow.Height = If(DayHeight > 150, 150, DayHeight)
                End If

            Else

                ' Each non-blank department note of the day gets its own row, prefixed with its
                ' department name and a separator text. The height is measured on the note alone,
                ' without that prefix.
                If subUse.rawDeptNotes IsNot Nothing AndAlso subUse.rawDeptNotes.Count > m Then
                    For val2 = 0 To subUse.rawDeptNotes(m).Count - 1
                        NoteText = subUse.rawDeptNotes(m)(val2).Notes.Replace("<BR>", vbNewLine).Trim()
                        If NoteText <> "" Then
                            RowData = New clPrintData.RowDetail(30, enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                            RowData.Cells.AddText(Format(StartDate.AddDays(m), "dd/MM/yy"))
                            RowData.Cells.AddText(subUse.rawDeptNotes(m)(val2).Department & StringTable.StringTable.GetMessageText(5448) & NoteText)
                            PartSection.Rows.Add(RowData)
                            NoteHeight = measureStringHeight(NoteText, width, Nothing) + 5
                            RowData.Height = If(NoteHeight > 150, 150, NoteHeight)
                        End If
                    Next val2
                End If

            End If

        Next m

        ' Column 0 holds the date and is styled bold; column 1 holds the note and is styled
        ' regular. Both columns are left-aligned, and the styles are applied only once rows exist.
        If PartSection.Rows.Count > 0 Then
            PartSection.ApplyColumnStyle(0, enumTextAlignment.MiddleLeft, 12, FontStyle.Bold)
            PartSection.ApplyColumnStyle(1, enumTextAlignment.MiddleLeft, 12, FontStyle.Regular)
        End If

        ' Because an empty section is never added, a period with no notes prints no notes section
        ' at all.
        If PartSection.Rows.Count > 0 Then
            PrintData.Sections.Add(PartSection)
        End If

    End Sub

#End Region

#Region "Roster"
    '************************************************************************************************************************************************
    '************************************************************************************************************************************************
    'NEED TO CALL FROM CLOUD ROSTER
    Public Function ConvertRosterData(ByVal StartDate As Date, ByVal useRoster As clRoster, ByVal Departments As List(Of String), ByVal SendByDepartment As Boolean, ByVal InternetRosterEnabled As Boolean, ByVal SiteName As String,
        ByVal RosterUserName As String, ByVal RosterPassword As String, ByVal UseDailyNotes As Boolean, ByVal BreakPrinting As enmBreakPrinting, ByVal ShowSurnameLast As Boolean, ByVal IsRotating As Boolean, ByVal RotationWeek As Integer,
                                          ByVal IsTemplate As Boolean, ByVal TemplateName As String, ByVal DoNotPrintUnassignedShiftsOnRoster As Boolean, ByVal SortOption As enmRosterSortOptions, ByVal SendByDay As Boolean, ByVal DayByDayDetailed As Boolean, ByVal AlwaysPrintAllStaff As Boolean,
                                          ByVal TwoPagesWide As Boolean, ByVal IsSecondWeek As Boolean, ByVal PrintCountAtBottom As Boolean, ByVal SepNotesByDept As Boolean, ByVal stfUse As clStaff, ByVal deptList As List(Of String), ByVal DoNotPrintRosterNames As Boolean) As clPrintData

        ' The pay group in effect on StartDate is looked up once and shared by every builder call
        ' below.
        Dim PayGrp = Groups.GetPayGroupAt(StartDate)

        ' Every builder call appends into this one object, which becomes the function's result.
        Dim PrintData As New clPrintData

        'Set up the Starting Details
        If SendByDepartment Then
            ' Each department gets its own call with a one-item list, passed as both the
            ' departments and the filter. Its pages are appended to the same PrintData in
            ' GarviDex.Departments order.
            For i As Integer = 0 To GarviDex.Departments.Count - 1
                Dim NewDepts As New List(Of String)
                'if a list of departments has been provided from Cloud Roster, use this list.  Otherwise, use the list from the computer
                If deptList.Count = 0 OrElse deptList.Contains(GarviDex.Departments(i).Name) Then
                    NewDepts.Clear()
                    NewDepts.Add(GarviDex.Departments(i).Name)
                    ' SendByDay selects the day-by-day builder, which takes TwoPagesWide and
                    ' DayByDayDetailed. The other builder takes BreakPrinting, IsSecondWeek and
                    ' PrintCountAtBottom instead. The per-department calls pass False in the
                    ' position where the combined calls pass True.
                    If SendByDay Then
                        ConvertDataRosterByDay(PayGrp, StartDate, useRoster, PrintData, NewDepts, UseDailyNotes, ShowSurnameLast, IsRotating, RotationWeek, IsTemplate, TemplateName,
                               DoNotPrintUnassignedShiftsOnRoster, False, SortOption, AlwaysPrintAllStaff, TwoPagesWide, SepNotesByDept, DayByDayDetailed, stfUse, NewDepts, DoNotPrintRosterNames)
                    Else
                        BuildRosterPrintData(PayGrp, StartDate, useRoster, PrintData, NewDepts, UseDailyNotes, BreakPrinting, ShowSurnameLast, IsRotating, RotationWeek, IsTemplate, TemplateName,
                               DoNotPrintUnassignedShiftsOnRoster, False, SortOption, AlwaysPrintAllStaff, IsSecondWeek, PrintCountAtBottom, SepNotesByDept, stfUse, NewDepts, DoNotPrintRosterNames)
                    End If
                End If

            Next i
        Else
            ' Without SendByDepartment, a single call covers the given Departments, and deptList
            ' is passed unchanged as the filter.
            If SendByDay Then
                ConvertDataRosterByDay(PayGrp, StartDate, useRoster, PrintData, Departments, UseDailyNotes, ShowSurnameLast, IsRotating, RotationWeek, IsTemplate, TemplateName,
                       DoNotPrintUnassignedShiftsOnRoster, True, SortOption, AlwaysPrintAllStaff, TwoPagesWide, SepNotesByDept, DayByDayDetailed, stfUse, deptList, DoNotPrintRosterNames)
            Else
                BuildRosterPrintData(PayGrp, StartDate, useRoster, PrintData, Departments, UseDailyNotes, BreakPrinting, ShowSurnameLast, IsRotating, RotationWeek, IsTemplate, TemplateName,
                       DoNotPrintUnassignedShiftsOnRoster, True, SortOption, AlwaysPrintAllStaff, IsSecondWeek, PrintCountAtBottom, SepNotesByDept, stfUse, deptList, DoNotPrintRosterNames)
            End If
        End If
        'old style internet pages
        If InternetRosterEnabled Then
            ' The footer is set only when the internet roster is enabled. If the site's portal is
            ' live, the footer shows the portal address. Otherwise the old-style address with the
            ' roster username and password is used, but only when UseOldInternetRoster is set; in
            ' any other case no footer is set here.
            If Not SitePortalIsLive(SiteCodeForSportal()) Then
                If GarviDex.UseOldInternetRoster Then
                    PrintData.PageFooter = "Internet Roster Address: " & GarviDex.InternetRosterURL & " Page Username: " & RosterUserName & " Password: " & RosterPassword & StringTable.StringTable.GetMessageText(16844)
                End If
            Else
                PrintData.PageFooter = "Latest BridaTo Portal Address: " & GarviDex.PortalURL
            End If

        End If

        'Send the Print Data
        Return PrintData

    End Function
#End Region

End Module
End Namespace
