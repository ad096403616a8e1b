' Helpers for the payroll form that copy timesheet data and build printable summary sections.
' FillDayShifts copies each day's shifts from a day list into a timesheet. AddSummarySections
' collects the departments that hours were paid to and adds summary sections for them. The clone
' functions copy payroll items or timesheets, then blank out every day whose flag in bS is False.
' Each timesheet or shift copy is made either by ObsaTo.Core.APIClone or by a JSON
' serialise/deserialise round trip, depending on ObsaTo.Core.FASTER.
Namespace WelroDex
Partial Public Class frmPayroll_API
  Inherits Form

  Private Sub FillDayShifts(ByVal d As Date, ByVal sf As Boolean, ByRef T As ObsaTo.Core.Timesheet, ByVal TL As ObsaTo.Core.Timesheet.DayList)

    Dim maxDay As Integer
    Dim ix As Integer
    Dim dx As Date
    Dim tD As ObsaTo.Core.Timesheet.Day
    Dim mShift As Integer

    ' When sf is False, 14 days are filled (offsets 0 to 13); when True, only 7 (offsets 0 to 6),
    ' so a start of Monday stops at the following Sunday.
    If sf = False Then
      maxDay = 13
    Else
      maxDay = 6
    End If

    For ix = 0 To maxDay
      dx = d.AddDays(ix)
      ' The target day is cleared first, so running this again replaces the shifts instead of
      ' adding duplicates.
      T.Days(dx).Shifts.Clear()
      tD = TL(dx)
      For mShift = 0 To tD.Shifts.Count - 1
        If ObsaTo.Core.FASTER Then
          ' Each shift is added as a copy made by the same FASTER switch rather than as the object
          ' held in TL.
          T.Days(dx).Shifts.Add(ObsaTo.Core.APIClone(tD.Shifts(mShift)))
        Else
          T.Days(dx).Shifts.Add(ObsaTo.Core.JSONDeserialise(Of ObsaTo.Core.Timesheet.Shift)(ObsaTo.Core.JSONSerialise(tD.Shifts(mShift))))
        End If
      Next
      tD = Nothing
    Next

  End Sub

  Private Sub AddSummarySections(ByVal d As String, ByVal sf As Boolean, ByVal s As clStaff, ByVal fR As clSubmitted, ByVal PayGroup As Date, ByRef p As clPrintData, ByVal bHeader As Boolean, ByVal bBreaks As Boolean, ByVal bLeaves As Boolean, ByVal ignoreConf As Boolean, ByVal bSuppressWages As Boolean, ByVal inc24 As Boolean, ByRef pTemp As clPrintData, Optional ByVal KWB As String = "")

    Dim iDay As Integer
    Dim pg As clGroups.clPayGroup
    Dim pDepts As List(Of String)
    Dim idDept As Integer
    Dim aPaid As Boolean
    Dim mSplit As Integer
    Dim mD As Integer

    pg = _comodFiles.Groups.GetPayGroupAt(PayGroup)

    aPaid = False

    ' Leave lines are only reported alongside breaks, so turning breaks off also turns leaves off.
    If bBreaks = False Then
      bLeaves = False
    End If

    'Get the department information.

    fR.Rows.Sort(s, False, False, False, False)

    ' Wage rates and terminations are refreshed from the timesheet start date before any summary
    ' is built.
    fR.UpdateWageRatesAndTerminations(s, KWB, fR.TimeSheetStartDate)

    pDepts = New List(Of String)

    'We need to cycle through the departments, and identify where any hours have been paid to.
    For iDay = 0 To fR.Rows.Count - 1
      For mD = 0 To fR.Rows(iDay).Days.Count - 1
        For mSplit = 0 To fR.Rows(iDay).Days(mD).PaidSplits.Count - 1

          If fR.Rows(iDay).Days(mD).PaidSplits(mSplit).Department <> "" Then
            aPaid = True
            If pDepts.Contains(fR.Rows(iDay).Days(mD).PaidSplits(mSplit).Department) = False Then
              pDepts.Add(fR.Rows(iDay).Days(mD).PaidSplits(mSplit).Department)
            End If
          End If

        Next
      Next
    Next

    'Now, we have the departments for the period.
    If aPaid = True Then
      'Now, we'll cycle through each department.
      For idDept = 0 To pDepts.Count - 1
        'Unique Dept.
        pTemp.Sections.Add(_comodMain.SummaryData(KWB, PayGroup, s, d, sf, fR, pg, pDepts(idDept), bHeader, bBreaks, bLeaves, ignoreConf, bSuppressWages, inc24, False))
      Next
    End If

    ' The overall section, with an empty department, always goes into p, while the per-department
    ' sections go into pTemp, which receives nothing when no split named a department.
    p.Sections.Add(_comodMain.SummaryData(KWB, PayGroup, s, d, sf, fR, pg, "", bHeader, bBreaks, bLeaves, ignoreConf, bSuppressWages, inc24, False))

  End Sub

  Private Function ClonePayrollItems(ByVal pI As List(Of PayrollItem), ByVal bS() As Boolean) As List(Of PayrollItem)

    ' The result keeps the input order, and every item is cloned with the same bS mask.
    ClonePayrollItems = New List(Of PayrollItem)

    Dim i As Integer

    'We will clone each item, and return.
    For i = 0 To pI.Count - 1
      Dim iNew As PayrollItem
      iNew = ClonePayrollItem(pI(i), bS)
      ClonePayrollItems.Add(iNew)
    Next

  End Function

  Private Function ClonePayrollItem(ByVal pI As PayrollItem, ByVal bS() As Boolean) As PayrollItem

    ' After the item copy, both timesheets are replaced with their own copies, so the mask below
    ' changes only the clone.
    ClonePayrollItem = _comodMain.Clone(Of PayrollItem)(pI)
    Dim t As ObsaTo.Core.Timesheet
    If ObsaTo.Core.FASTER Then
      t = ObsaTo.Core.APIClone(pI.TimesheetOrig)
    Else
      t = ObsaTo.Core.JSONDeserialise(Of ObsaTo.Core.Timesheet)(ObsaTo.Core.JSONSerialise(pI.TimesheetOrig))
    End If

    ClonePayrollItem.TimesheetOrig = t

    Dim tU As ObsaTo.Core.Timesheet
    If ObsaTo.Core.FASTER Then
      tU = ObsaTo.Core.APIClone(pI.TimesheetToUpdate)
    Else
      tU = ObsaTo.Core.JSONDeserialise(Of ObsaTo.Core.Timesheet)(ObsaTo.Core.JSONSerialise(pI.TimesheetToUpdate))
    End If

    Dim iDay As Integer

    ' bS needs at least 14 entries, where index i means start date plus i days. For example, bS(3)
    ' = False empties the fourth day of TimesheetToUpdate, while TimesheetOrig keeps all its days.
    For iDay = 0 To 13

      Dim iDate As Date

      iDate = GetTimesheetStartDate(tU).AddDays(iDay)

      If bS(iDay) = True Then
        'Skip this one.
      Else
        tU.Days(iDate) = New ObsaTo.Core.Timesheet.Day
      End If

    Next

    ClonePayrollItem.TimesheetToUpdate = tU

    Return ClonePayrollItem

  End Function

  Private Function CloneTimesheetDays(ByVal tD As ObsaTo.Core.Timesheet, ByVal bS() As Boolean) As ObsaTo.Core.Timesheet

    Dim t As ObsaTo.Core.Timesheet

    If ObsaTo.Core.FASTER Then
      t = ObsaTo.Core.APIClone(tD)
    Else
      t = ObsaTo.Core.JSONDeserialise(Of ObsaTo.Core.Timesheet)(ObsaTo.Core.JSONSerialise(tD))
    End If

    'Now, we are going to remove the days marked as FALSE from it.

    Dim iDay As Integer

    For iDay = 0 To 13

      Dim iDate As Date

      ' The start date comes from the source timesheet, but empty days are written only into the
      ' copy t.
      iDate = GetTimesheetStartDate(tD).AddDays(iDay)

      If bS(iDay) = True Then
      ElseIf bS(iDay) = False Then
        t.Days(iDate) = New ObsaTo.Core.Timesheet.Day
      End If

    Next

    Return t

  End Function

End Class
End Namespace
