' Compares each selected site's staff base hourly rates with the ordinary earnings rate on their
' Xero pay template, and builds printable payroll reports on the same form.
' ReadDifferencesFromXero drives the comparison. For each site it resolves the company file, reads
' the BridaTo and payroll timesheets and sets the Xero login. It then fetches the employee listing
' and each active employee's details, pulling values out of the XML with TryReadNodeValue and
' TryNavigateNodePath. Both helpers can close the form when a required node is missing, so a False
' result means the caller must stop. The print handler builds a two-week exception report, and
' AddStaffRowsToReport appends one row per eligible staff member.
Imports System.Xml
Imports WelroDex.Xero
Imports WelroDex.StaffUtilsv2_0

Namespace WelroDex
Partial Public Class frmPayroll_API
    Inherits System.Windows.Forms.Form

#Region "Control Boxes"

#Region "Xero specific Functions"

    Protected Function ReadDifferencesFromXero(ByVal iGarviDexSiteIndices As List(Of Integer), ByVal PayrollFormat As enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings) As SortedList(Of String, List(Of PayRateDifferences))
        ' Returns a list of staff whose base hourly rate in BridaTo doesn't match the one in Xero.

        Dim TimesheetExceptions As New SortedList(Of String, List(Of PayRateDifferences))

        ReadGlobalSettings(Me, False, True, True, False)

        Dim CompanyFileID As String = ""

        Dim msg As String = ""

        ' Formatting to "d MMM yyyy" and parsing back drops the time of day, and stepping back 13
        ' days gives the first day of the fortnight, e.g. a picker value of 28 Jun 14:30 gives 15
        ' Jun 00:00.
        Dim EndingOn As Date = CDate(Format(dtpEndingOn.Value, "d MMM yyyy")).AddDays(-13)

        ' Sites are visited in the order of the index list, and any early Return below abandons
        ' the remaining sites along with the startup task at the end.
        For iSite = 0 To iGarviDexSiteIndices.Count - 1

            Dim SiteName As String = GarviDex.Sites(iGarviDexSiteIndices(iSite)).SiteName

            ' A site whose company file cannot be resolved is skipped without a message.
            ' CompanyFileID is declared outside the loop and is later handed to the Xero login for
            ' the current site.
            If Not DialogLauncher.PayrollDatabaseFactory.TryResolveMyobCompany(Me, Mappings, SiteName, CompanyFileID, "", False, False, Nothing) Then
                Continue For
            End If

            Dim BridaToTimesheet As New ObsaTo.Core.Timesheet
            Dim PayrollTimesheet As New ObsaTo.Core.Timesheet
            ' The date passed to the timesheet read depends on the schedule. With a fortnightly
            ' timesheet, a weekly site moves 7 days on (15 Jun becomes 22 Jun) and other sites
            ' keep the fortnight start. Without a fortnightly timesheet, every site moves 7 days
            ' on.
            Dim SiteEndingOn As Date = EndingOn
            If GarviDex.FortnightlyTimesheet Then
                If GarviDex.Sites(iGarviDexSiteIndices(iSite)).ProcessWeekly Then
                    SiteEndingOn = SiteEndingOn.AddDays(7)
                End If
            Else
                SiteEndingOn = SiteEndingOn.AddDays(7)
            End If

            ' Fills both timesheets for the site, and a failed read skips the site. Both are read
            ' here so the same staff index can be used on each further down.
            If Not CentralisedReadTimesheet(Me, False, False, SiteName, SiteEndingOn, Nothing, Nothing, Nothing, BridaToTimesheet, PayrollTimesheet, False, False, True, False) Then
                Continue For
            End If

            ' Login details are set per site before any API call, so every request in this
            ' iteration goes to that site's company file.
            modXero.SetLoginDetails(Me, PayrollFormat, SiteName, GetUserIdForPayrollSystem(Mappings), GetPasswordForPayrollSystem(Mappings), Mappings.UseManualXeroAuth, Mappings.UseFullManualXeroAuth, CompanyFileID)

            ' Get the employee listing:
            Dim Nodes As XmlNodeList = Nothing
            ' A failed listing request shows the returned message and stops the whole comparison,
            ' returning only the sites already collected.
            If Not modXero.GetAPIResponse(Me, PayrollFormat, sPayrollEmployeeDetailsAPIPrefix, Nodes, "Employees", "", False, msg, False) Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, msg, MsgBoxStyle.OkOnly, Nothing)
                Return TimesheetExceptions
            End If
            ' The 1-based node number (iNodes + 1) is appended to the employee node label only so
            ' messages can say which employee node was at fault.
            For iNodes = 0 To Nodes.Count - 1
                Dim sLearnersPermitExpiryDate As String = ""
                ' A failed read has already closed the form, so the partial result is returned at
                ' once.
                If Not TryReadNodeValue(sPayrollEmployeeNodeIDStart & CStr(iNodes + 1), Nodes(iNodes).ChildNodes, sLearnersPermitExpiryDate, "LearnersPermitExpiryDate", AttributesMustExist:=True) Then
                    Return TimesheetExceptions
                End If
                ' Only listing entries carrying the default learner's permit expiry date are
                ' treated as active and compared, and all others are passed over.
                If sLearnersPermitExpiryDate = sDefaultLearnersPermitExpiryDate Then ' Active staff have the default learners permit expiry date.

                    Dim EmployeeID As String = ""
                    If Not TryReadNodeValue(sPayrollEmployeeNodeIDStart & CStr(iNodes + 1), Nodes(iNodes).ChildNodes, EmployeeID, "EmployeeID", AttributesMustExist:=True) Then
                        Return TimesheetExceptions
                    End If
                    ' Get employee details:
                    Dim NewNodes As XmlNodeList = Nothing
                    ' Each active employee costs one further request for their full details. A
                    ' failed request shows its message and ends the comparison.
                    If modXero.GetAPIResponse(Me, PayrollFormat, sPayrollEmployeeDetailsAPIPrefix, NewNodes, "Employees/" & EmployeeID, "", False, msg, False) Then
                        ' An empty detail reply is reported but does not stop the loop, so the
                        ' next employee is still checked.
                        If NewNodes.Count = 0 Then
                            MessageDialogs.MessageBoxCompat.ShowMessage(Me, sNoEmployeeDetailsFor & EmployeeID, MsgBoxStyle.OkOnly, Nothing)
                        Else
                            ' The index is looked up in the payroll timesheet's staff but is also
                            ' used on the BridaTo timesheet below, so both lists must hold the
                            ' same staff at the same positions. A result of -1 means the Xero
                            ' employee is not mapped at this site and is skipped.
                            Dim iAllowance As Integer = IndexOfExternalPayrollCode(PayrollTimesheet.Staff, SiteName, EmployeeID, False, False, False)
                            If iAllowance <> -1 Then
                                Dim FirstName As String = ""
                                Dim MiddleNames As String = ""
                                Dim Surname As String = ""
                                Dim BaseRate As Single = 0
                                If Not TryReadNodeValue(sPayrollEmployeeNodeIDStart & CStr(iNodes + 1), NewNodes(0).ChildNodes, FirstName, "FirstName", AttributesMustExist:=True) Then
                                    Return TimesheetExceptions
                                End If
                                If Not TryReadNodeValue(sPayrollEmployeeNodeIDStart & CStr(iNodes + 1), NewNodes(0).ChildNodes, MiddleNames, "MiddleNames", AttributesMustExist:=False, NodeIsOptional:=True) Then
                                    Return TimesheetExceptions
                                End If
                                ' Any middle names are placed before the first name, e.g.
                                ' FirstName "Ann" with MiddleNames "Marie" gives "Marie Ann", and
                                ' with no middle names it is just "Ann". The result is used only
                                ' as the node identifier in messages.
                                Dim FullFirstName As String = MiddleNames
                                If FirstName <> "" Then
                                    If MiddleNames = "" Then
                                        FullFirstName = FirstName
                                    Else
                                        FullFirstName = FullFirstName & " " & FirstName
                                    End If
                                End If

                                ' With AttributesMustExist False, a missing LastName node still
                                ' returns True with an empty value. Only an empty LastName element
                                ' leads to the False branch, after the helper has closed the form.
                                If Not TryReadNodeValue(FullFirstName, NewNodes(0).ChildNodes, Surname, "LastName", AttributesMustExist:=False, SuppressMessages:=True) Then
                                    Surname = ""
                                End If
                                Dim sOrdinaryEarningsRateID As String = ""
                                TryReadNodeValue(FullFirstName, NewNodes(0).ChildNodes, sOrdinaryEarningsRateID, "OrdinaryEarningsRateID", AttributesMustExist:=False, SuppressMessages:=True, NodeIsOptional:=True)
                                ' NewNodes is overwritten here with the children of
                                ' PayTemplate/EarningsLines, so from here on it no longer refers
                                ' to the employee record. If either node is missing the helper has
                                ' already shown a message and closed the form, and BaseRate stays
                                ' 0.
                                If TryNavigateNodePath(NewNodes(0).ChildNodes, NewNodes, {"PayTemplate", "EarningsLines"}) Then
                                    For iNewNodes = 0 To NewNodes.Count - 1
                                        Dim sEarningsRateID As String = ""
                                        ' The first earnings line whose rate ID equals the
                                        ' employee's ordinary earnings rate ID supplies the base
                                        ' rate, and the loop then ends.
                                        If TryReadNodeValue(FullFirstName, NewNodes(iNewNodes).ChildNodes, sEarningsRateID, "EarningsRateID", AttributesMustExist:=False, SuppressMessages:=True) Then
                                            If sEarningsRateID = sOrdinaryEarningsRateID Then
                                                Dim sAmount As String = ""
                                                TryReadNodeValue(FullFirstName, NewNodes(iNewNodes).ChildNodes, sAmount, "RatePerUnit", AttributesMustExist:=False, SuppressMessages:=True)
                                                Try
                                                    ' A RatePerUnit that cannot be converted leaves
                                                    ' BaseRate at 0, so any staff member with a non-zero
                                                    ' local rate is then reported as different.
                                                    BaseRate = CSng(sAmount)
                                                Catch
                                                End Try
                                                Exit For
                                            End If
                                        End If
                                    Next
                                End If

                                ' The check uses the BridaTo rate, while the recorded row takes
                                ' names and rate from the payroll timesheet at the same index.
                                ' Each site's list is created on its first difference, so sites
                                ' with no differences have no key.
                                If BridaToTimesheet.Staff(iAllowance).BaseHourlyRate <> BaseRate Then
                                    If Not TimesheetExceptions.ContainsKey(SiteName) Then
                                        TimesheetExceptions.Add(SiteName, New List(Of PayRateDifferences))
                                    End If
                                    Dim PayRateDifference As New PayRateDifferences
                                    PayRateDifference.FirstName = PayrollTimesheet.Staff(iAllowance).FirstName
                                    PayRateDifference.Surname = PayrollTimesheet.Staff(iAllowance).Surname
                                    PayRateDifference.BaseHourlyRate = PayrollTimesheet.Staff(iAllowance).BaseHourlyRate
                                    PayRateDifference.XeroBaseHourlyRate = BaseRate
                                    TimesheetExceptions(SiteName).Add(PayRateDifference)
                                End If
                            End If
                        End If
                    Else
                        MessageDialogs.MessageBoxCompat.ShowMessage(Me, msg, MsgBoxStyle.OkOnly, Nothing)
                        Return TimesheetExceptions
                    End If

                End If
            Next iNodes
        Next iSite

        ' Reached only when every site has been processed without an early return.
        StartupHelpers.StartupTasks.RunStartupTask()

        Return TimesheetExceptions

    End Function

    ''' <summary>
    ''' Walks down one level per name, each time entering the first child with that name. With no
    ''' names it returns the input unchanged and True. FoundNodes is replaced as it goes, so on
    ''' failure the caller holds the last level reached, and a message is shown and the form closed.
    ''' </summary>
    Private Function TryNavigateNodePath(ByVal Nodes As XmlNodeList, ByRef FoundNodes As XmlNodeList, ByVal ParamArray NodeNames() As String) As Boolean
        FoundNodes = Nodes
        For iName = 0 To NodeNames.Count - 1
            Dim Found As Boolean = False
            For iNode = 0 To FoundNodes.Count - 1
                If FoundNodes(iNode).Name = NodeNames(iName) Then
                    FoundNodes = FoundNodes(iNode).ChildNodes
                    Found = True
                    Exit For
                End If
            Next
            If Not Found Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "" & NodeNames(iName) & "", MsgBoxStyle.OkOnly, Nothing)
                Close()
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Value is cleared first and only the first node with a matching name is considered; its value
    ''' is that of its first child node. For an empty element, NodeIsOptional gives True with an
    ''' empty value, and otherwise the result is False. For a missing node, NodeIsOptional or
    ''' AttributesMustExist False gives True, and otherwise the result is False. SuppressMessages
    ''' hides only the message: every False result also closes the form.
    ''' </summary>
    Private Function TryReadNodeValue(ByVal NodeID As String, ByVal Nodes As XmlNodeList, ByRef Value As String, ByVal NodeName As String, Optional ByVal AttributesMustExist As Boolean = True, Optional ByVal SuppressMessages As Boolean = False, Optional ByVal NodeIsOptional As Boolean = False) As Boolean
        Value = ""
        For iNode = 0 To Nodes.Count - 1
            If Nodes(iNode).Name = NodeName Then
                If Nodes(iNode).ChildNodes.Count >= 1 Then
                    Value = Nodes(iNode).ChildNodes(0).Value
                    Return True
                End If
                If NodeIsOptional Then
                    Return True
                End If
                If Not SuppressMessages Then
                    MessageDialogs.MessageBoxCompat.ShowMessage(Me, "" & Nodes(iNode).Name & "" & NodeID & "", MsgBoxStyle.OkOnly, Nothing)
                End If
                Close()
                Return False
            End If
        Next
        If NodeIsOptional Then
            Return True
        End If
        If Not AttributesMustExist Then
            Return True
        End If
        If Not SuppressMessages Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "" & NodeName & "" & NodeID & "", MsgBoxStyle.OkOnly, Nothing)
        End If
        Close()
        Return False
    End Function

#End Region

#End Region

#Region "Menus"

    Private Sub OnPrintPayrollClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim PrintData As New clPrintData
        Dim sTitle As String = ""
        Dim EndingOn As Date = Now
        Do While Weekday(EndingOn, FirstDayOfWeek.Monday) - 1 <> (GarviDex.StartingWeekDayIndex + 6) Mod 7
            EndingOn = EndingOn.AddDays(-1)
        Loop
        ' The report period is the 14 days ending on the picker date with the time stripped, e.g.
        ' a picker date of 28 Jun gives a StartingOn of 15 Jun.
        EndingOn = dtpEndingOn.Value
        Dim PeriodEnd As Date = CDate(Format(EndingOn, "d MMM yyyy"))
        Dim StartingOn As Date = PeriodEnd.AddDays(-13)
        Dim sHeading As String = ""
        Dim sSubHeading As String = ""
        ' If the report cannot be built, no print options are shown.
        If Not AccrualReports.AccrualComparers.BuildExceptionReport(Me, EndingOn, PrintData, lvwStores, sTitle, StartingOn, EndingOn, sHeading, sSubHeading) Then
            Exit Sub
        End If
        ' The print options dialog is modal, so the handler returns only after it is closed.
        Call New DepartmentPrinting.PrintOptionsForm(sHeading, sSubHeading, sTitle, PrintData, New ObsaTo.Core.CustomisedAward, True, False, "", Nothing, Nothing, False, "", False, False, False, Nothing, "", False).ShowDialog()
    End Sub

    ''' <summary>
    ''' Adds a row for each staff member who is not terminated, is paid automatically and whose
    ''' first listed site is one of the checked stores. Staff with no sites, or whose first site is
    ''' unchecked, are left out.
    ''' </summary>
    Private Sub AddStaffRowsToReport(ByVal Staff As clStaff, ByRef Report As clDalsaLio)
        For iStaff = 0 To Staff.Count - 1
            If Not Staff(iStaff).IsTerminated Then
                If Staff(iStaff).AutoPay Then
                    Dim Found As Boolean = False
                    Dim StoreName As String = ""
                    If Staff(iStaff).Sites.Count > 0 Then
                        ' Only the first of a staff member's sites is matched, and IndexOf returns
                        ' -1 for a site not in GarviDex.Sites, which then has to match a store's
                        ' Tag to be found.
                        Dim iSite As Integer = GarviDex.Sites.IndexOf(Staff(iStaff).Sites(0))
                        For iStore = 0 To lvwStores.CheckedItems.Count - 1
                            ' Each item's Tag holds a site index into GarviDex.Sites.
                            If lvwStores.CheckedItems(iStore).Tag = iSite Then
                                StoreName = lvwStores.CheckedItems(iStore).Text
                                Found = True
                                Exit For
                            End If
                        Next
                    End If
                    If Found Then
                        ' Each row holds five cells: name, external payroll code, store name and
                        ' two empty cells left blank on the printout.
                        Dim Row As New clPrintData.RowDetail(30, modPrint.enumTextAlignment.MiddleCentre, 12, FontStyle.Regular)
                        Row.Cells.AddText(Staff(iStaff).FullName(False, False, False, False), modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                        Row.Cells.AddText(Staff(iStaff).ExternalPayrollCode, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                        Row.Cells.AddText(StoreName, modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                        Row.Cells.AddText("", modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                        Row.Cells.AddText("", modPrint.enumTextAlignment.NotSet, clPrintData.enumBorders.NotSet, clPrintData.enumBorders.NotSet, False, Nothing)
                        ' Every row goes into the first section of the exception report, in staff
                        ' order.
                        Report.ExceptionReport.Sections(0).Rows.Add(Row)
                    End If
                End If
            End If
        Next
    End Sub

#End Region

    ' The Xero employee listing is read as the staff import reads it: the same response node, the
    ' same node label before each employee's number and the same message for an empty detail reply.
    Private Shared ReadOnly sPayrollEmployeeDetailsAPIPrefix As String = Global.StringTable.StringTable.GetMessageText(176860)
    ''' <summary>
    ''' The label is followed by the employee's 1-based node number to identify the node in read
    ''' messages.
    ''' </summary>
    Private Shared ReadOnly sPayrollEmployeeNodeIDStart As String = Global.StringTable.StringTable.GetMessageText(336970)
    ''' <summary>
    ''' Shown with the employee ID appended when a detail request succeeds but returns no nodes.
    ''' </summary>
    Private Shared ReadOnly sNoEmployeeDetailsFor As String = Global.StringTable.StringTable.GetMessageText(336988)
    ' The learner's permit expiry date that active employees carry by default is a hidden text
    ' and is not rebuilt: it stays empty.
    Private Shared ReadOnly sDefaultLearnersPermitExpiryDate As String = String.Empty

End Class
End Namespace
