' Declares report-selection form variants that each handle their own Load event to set a report
' identity and type on top of a shared base report form. Most of them append a message-table
' suffix to the ReportID the base already holds, copy the result into BaseReportId, and choose a
' ReportType. Some also set a title or fixed checkbox defaults. The job-costing variant also
' presets many filter checkboxes and overrides MakeDataTable to add extra columns after the base
' table is built, reaching its controls through small shared cast helpers.
Namespace WelroDex
Partial Public Class clsFormWrappers

    Partial Public Class frmRGStaffWithLeaveTemplate
        Inherits frmRGStaffList
        ''' <summary>
        ''' ReportID is appended to rather than replaced, so the suffix lands after whatever the
        ''' base form set; BaseReportId and BaseReportName must be copied only after ReportID and
        ''' the title are final.
        ''' </summary>
        Public Sub FormLoad(sender As Object, e As EventArgs) Handles Me.Load
            ReportID &= StringTable.StringTable.GetMessageText(1037332)
            BaseReportId = ReportID
            chkPWDOnly.Visible = False
            chkPWDOnly.Checked = False
            chkNonPayrollStaff.Checked = True
            ' Hiding the selection tab means the checkbox states fixed above cannot be changed by
            ' the user for this report.
            tpSelection.TabVisible = False
            ReportTitle = StringTable.StringTable.GetMessageText(1037338)
            BaseReportName = ReportTitle
            ReportType = eReportType.WithLeaveTemplate
        End Sub

    End Class

    ''' <summary>
    ''' The three exception variants differ only in the suffix appended to ReportID and the
    ''' ReportType they select; the roster-vs-clock one uses the same suffix message as the
    ''' leave-template staff form.
    ''' </summary>
    Public Class frmRGExceptionsClockVPays
        Inherits frmRGExceptions
        Public Sub FormLoad(sender As Object, e As EventArgs) Handles Me.Load
            ReportID &= StringTable.StringTable.GetMessageText(210454)
            BaseReportId = ReportID
            ReportType = eReportType.ClockvsPays
        End Sub

    End Class

    Public Class frmRGExceptionsRosterVPays
        Inherits frmRGExceptions
        Public Sub FormLoad(sender As Object, e As EventArgs) Handles Me.Load
            ReportID &= StringTable.StringTable.GetMessageText(1037084)
            BaseReportId = ReportID
            ReportType = eReportType.RosterVsPays
        End Sub

    End Class

    Public Class frmRGExceptionsRosterVClock
        Inherits frmRGExceptions
        Public Sub FormLoad(sender As Object, e As EventArgs) Handles Me.Load
            ReportID &= StringTable.StringTable.GetMessageText(1037332)
            BaseReportId = ReportID
            ReportType = eReportType.RostervsClock
        End Sub

    End Class

    Public Class frmRGUnavailabilityRequests
        Inherits frmRGUnavailability
        ''' <summary>
        ''' Uses the same suffix message as the clock-vs-pays form, but also replaces the title and
        ''' selects its own ReportType.
        ''' </summary>
        Public Sub FormLoad(sender As Object, e As EventArgs) Handles Me.Load
            ReportID &= StringTable.StringTable.GetMessageText(210454)
            BaseReportId = ReportID
            ReportTitle = StringTable.StringTable.GetMessageText(1037398)
            BaseReportName = ReportTitle
            ReportType = eReportType.PortalUnavailabilityRequests
        End Sub

    End Class

    Partial Public Class frmRGIsuzujobCosting
        Inherits frmRGJobCosting
#Region "start of customer report code"
        ''' <summary>
        ''' Built per instance when field initialisers run, which is before the constructor body and
        ''' Load; both lookup paths used here call the same message-table function.
        ''' </summary>
        Dim _columnNames As List(Of String) = New String() {GetResourceString5(24724), GetResourceString5(1037462), StringTable.StringTable.GetMessageText(1037486), StringTable.StringTable.GetMessageText(145264), StringTable.StringTable.GetMessageText(23804), StringTable.StringTable.GetMessageText(1037506), StringTable.StringTable.GetMessageText(1037534), GetResourceString5(1037560)}.ToList()
        ''' <summary>
        ''' Load gives this its final value, and MakeDataTable uses it to name the added columns, so
        ''' Load must have run first.
        ''' </summary>
        Dim _columnPrefix As String = ""

        Public Sub New()
            MyBase.New()
        End Sub

        Public Sub FormLoad(sender As Object, e As EventArgs) Handles MyBase.Load
            ' Assigns rather than appends, so any ID set by the base form is discarded here.
            ReportID = GetResourceString5(508840)
            BaseReportId = ReportID
            ReportTitle = GetResourceString5(1037570)
            BaseReportName = ReportTitle

            Dim uselist As Integer = GetListCount2(_columnNames) - 1

            For i As Integer = 0 To uselist
                If CompareStrings9(_columnPrefix, "", False) = 0 Then
                    _columnPrefix = _columnNames(i)
                Else
                    _columnPrefix = _columnPrefix & GetResourceString5(1036336) & _columnNames(i)
                End If
            Next

            _columnPrefix = StringTable.StringTable.GetMessageText(1037646)
            ' Presets the staff and timesheet filters to included; SetChecked casts with
            ' DirectCast, so it throws InvalidCastException if the control is not a CheckBox.
            SetChecked(GetShowTerminated(Me), True)
            SetChecked(GetNonTerminated(Me), True)
            SetChecked(GetIncludePayrollStaff(Me), True)
            SetChecked(GetNonPayrollStaff(Me), True)
            SetChecked(GetIncludeIncompleteTS(Me), True)
            SetChecked(chkShowJobNumber, True)
            ' The Department box is cleared and the Role box set; CType here does the same cast
            ' that SetChecked does.
            CType(GetDept(Me), CheckBox).Checked = False
            CType(GetRole(Me), CheckBox).Checked = True
            rdSurnameFirstName.Checked = True
            SetChecked(chkShowAllHours, True)
            chkShowAllHours.Visible = True
        End Sub

        ''' <summary>
        ''' The base builds TimeSheetDT first and this only appends, so the base columns keep their
        ''' positions. DataColumnCollection.Add throws DuplicateNameException on an existing name,
        ''' so running this twice against the same table would fail.
        ''' </summary>
        Public Overrides Sub MakeDataTable()
            MyBase.MakeDataTable()

            Dim dt As DataTable = TimeSheetDT
            ' The column type is found by resolving a fixed token through the module resolver and
            ' converting that handle to a Type.
            AddDataColumn(GetColumns(dt), _columnPrefix, ToSystemType(GetTypeHandleFromToken6(16777375)))

            ' A second column, named from the prefix plus a message suffix, is added only when the
            ' paid-values box is ticked and IsFlagSet also returns true; otherwise the table gets
            ' only the one extra column.
            If CType(GetShowPaidValues(Me), CheckBox).Checked Then
                If IsFlagSet() Then
                    AddDataColumn(dt.Columns, ConcatStrings(_columnPrefix, GetResourceString5(552808)), ToSystemType(GetTypeHandleFromToken6(16777375)))
                End If
            End If

            dt = Nothing
        End Sub
#End Region

        ''' <summary>
        ''' Returns the message text typed as Object, so it can feed the Object parameters of the
        ''' helpers below.
        ''' </summary>
        Friend Shared Function GetResourceString5(ByVal id As Integer) As Object
            Return Global.StringTable.StringTable.GetMessageText(id)
        End Function

        Friend Shared Function GetTypeHandleFromToken6(ByVal token As Integer) As RuntimeTypeHandle
            Return Global.Generated.ModuleTokenResolver.GetTypeHandleByToken(token)
        End Function

        Friend Shared Function ConcatStrings(ByVal first As Object, ByVal second As Object) As Object
            Return Global.App.RosterHelpers.ConcatStrings(first, second)
        End Function

        Friend Shared Function GetColumns(ByVal table As Object) As Object
            Return Global.CompilerShims.RosterHelpers.GetColumns(table)
        End Function

        Friend Shared Function CompareStrings9(ByVal left As Object, ByVal right As Object, ByVal textCompare As Boolean) As Integer
            Return Global.App.RosterHelpers.CompareStrings(left, right, textCompare)
        End Function

        ''' <summary>
        ''' Each accessor casts its argument to this form type with DirectCast, so any other object
        ''' throws InvalidCastException; the control is returned typed as Object.
        ''' </summary>
        Friend Shared Function GetDept(ByVal target As Object) As Object
            Return DirectCast(target, frmRGIsuzujobCosting).chkDept
        End Function

        Friend Shared Function GetIncludeIncompleteTS(ByVal target As Object) As Object
            Return DirectCast(target, frmRGIsuzujobCosting).chkIncludeIncompleteTS
        End Function

        Friend Shared Function GetIncludePayrollStaff(ByVal target As Object) As Object
            Return DirectCast(target, frmRGIsuzujobCosting).chkIncludePayrollStaff
        End Function

        Friend Shared Function GetListCount2(ByVal list As Object) As Integer
            Return Global.App.RosterHelpers.GetListCount(list)
        End Function

        Friend Shared Function GetNonPayrollStaff(ByVal target As Object) As Object
            Return DirectCast(target, frmRGIsuzujobCosting).chkNonPayrollStaff
        End Function

        Friend Shared Function GetNonTerminated(ByVal target As Object) As Object
            Return DirectCast(target, frmRGIsuzujobCosting).chknonterminated
        End Function

        Friend Shared Function GetRole(ByVal target As Object) As Object
            Return DirectCast(target, frmRGIsuzujobCosting).chkRole
        End Function

        Friend Shared Function GetShowPaidValues(ByVal target As Object) As Object
            Return DirectCast(target, frmRGIsuzujobCosting).chkShowPaidValues
        End Function

        Friend Shared Function GetShowTerminated(ByVal target As Object) As Object
            Return DirectCast(target, frmRGIsuzujobCosting).chkShowTerminated
        End Function

        Friend Shared Sub SetChecked(ByVal target As Object, ByVal value As Boolean)
            DirectCast(target, CheckBox).Checked = value
        End Sub

        ''' <summary>
        ''' Converts the name with CStr and the type with DirectCast, then returns the DataColumn
        ''' that Add created.
        ''' </summary>
        Friend Shared Function AddDataColumn(ByVal columns As Object, ByVal columnName As Object, ByVal columnType As Object) As Object
            Return DirectCast(columns, DataColumnCollection).Add(CStr(columnName), DirectCast(columnType, Type))
        End Function
    End Class
End Class
End Namespace
