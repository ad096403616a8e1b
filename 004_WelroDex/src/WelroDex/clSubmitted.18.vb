' Describes the layout of a submitted timesheet: a list of column definitions and a list of
' per-staff rows. clColumns builds each clColumn from a long set of flags and finds columns by
' Name. clRows holds clRow entries keyed by staff code. It can add rows, reuse existing ones, or
' treat several codes as aliases for one row. It can sort rows by formatted staff name using a
' RowSorter. Its AllocatePaidShiftsToPayMinutes fills a clPaySpread from a roster and a submitted
' timesheet, then passes both on to AllocateSubmittedPaidShiftsToPayMinutes.
Imports C1.Win.C1FlexGrid
Imports WelroDex.BridaToService
Imports SolriNia

Namespace WelroDex
Partial Public Class clSubmitted
    Partial Public Class clDailySales
    End Class
    ''' <summary>
    ''' Column info for a timesheet.
    ''' </summary>
    <Serializable()>
    Public Class clColumns
        Inherits List(Of clColumn)

        ''' <summary>
        ''' Make a list of all the columns in the Timesheet, to show onscreen or printed.
        ''' </summary>
        Public Overloads Sub Add(ByVal Name As String, ByVal [Alias] As String, ByVal IsManual As Boolean,
                                   ByVal ShowOnTimeSheet As Boolean,
                                   ByVal UseInBudgetCalcs As Boolean,
                                   ByVal AssignAsRole As Boolean, ByVal OBSOLETE As Boolean,
                                   ByVal DoNotFeedToPayroll As Boolean,
                                   ByVal DoesNotFlowToEndOfDay As Boolean,
                                   ByVal NegateForPayroll As Boolean,
                                   ByVal Multiplier As Single,
                                   ByVal LMFixRate As Boolean,
                                   ByVal IsOpt As Boolean,
                                   ByVal IncludeTruncated As Boolean,
                                   ByVal NoCasLoad As Boolean,
                                   ByVal MinHrs As Single,
                                   ByVal MinIsPerPay As Boolean,
                                   ByVal MinIsPerWeek As Boolean,
                                   ByVal MaxHrs As Single,
                                   ByVal MaxIsPerPay As Boolean,
                                   ByVal MaxIsPerWeek As Boolean,
                                   ByVal RoundUp As Boolean,
                                   ByVal UseAltRate As Boolean,
                                   ByVal PayrollCode As String,
                                   ByVal AddPCToCol As String,
                                   ByVal PCToAdd As Single, ByVal isLeave As Boolean,
                                   ByVal InclInHrsTot As Boolean, ByVal ExclFromHrsPaid As Boolean,
                                   ByVal AltBaseRate As String,
                                   ByVal WLPayrollOnly As Boolean)
            Dim C As clColumn

            ' Each argument is copied onto a fresh clColumn, which is then appended. Names are not
            ' checked for duplicates, so a repeated Name adds a second entry and IndexOf will only
            ' ever find the first. IncludeTruncated is stored as InclTrunc. InclInHrsTot,
            ' ExclFromHrsPaid and AltBaseRate are set here, overwriting the defaults the clColumn
            ' constructor gives them.
            C = New clColumn
            With C
                .Name = Name
                .[Alias] = [Alias]
                .IsManual = IsManual
                .ShowOnTimesheet = ShowOnTimeSheet
                .DoNotFeedToPayroll = DoNotFeedToPayroll
                .UseInBudgetCalcs = UseInBudgetCalcs
                .AssignAsRole = AssignAsRole
                .DoesNotFlowToEndOfDay = DoesNotFlowToEndOfDay
                .NegateForPayroll = NegateForPayroll
                .Multiplier = Multiplier
                .LMFixRate = LMFixRate
                .IsOpt = IsOpt
                .InclTrunc = IncludeTruncated
                .NoCasLoad = NoCasLoad
                .MinHrs = MinHrs
                .MinIsPerPay = MinIsPerPay
                .MinIsPerWeek = MinIsPerWeek
                .MaxHrs = MaxHrs
                .MaxIsPerPay = MaxIsPerPay
                .MaxIsPerWeek = MaxIsPerWeek
                .RoundUp = RoundUp
                .UseAltRate = UseAltRate
                .PayrollCode = PayrollCode
                .AddPCToCol = AddPCToCol
                .PCToAdd = PCToAdd
                .isLeave = isLeave
                .InclInHrsTot = InclInHrsTot
                .ExclFromHrsPaid = ExclFromHrsPaid
                .AltBaseRate = AltBaseRate
                .WLPayrollOnly = WLPayrollOnly
            End With
            MyBase.Add(C)
        End Sub
        ''' <summary>
        ''' Linear search on Name only; Alias is not considered. Returns the position of the first
        ''' column whose Name equals the argument, or -1 when none does or the list is empty.
        ''' </summary>
        Public Overloads Function IndexOf(ByVal Name As String) As Integer
            Dim i As Integer
            For i = 0 To MyBase.Count - 1
                If Me.Item(i).Name = Name Then
                    Return i
                End If
            Next
            Return -1
        End Function
    End Class
    ''' <summary>
    ''' Column info for a timesheet.
    ''' </summary>
    <Serializable()>
    Public Class clColumn
        Public Name As String
        Public [Alias] As String
        Public IsManual As Boolean
        Public ShowOnTimesheet As Boolean
        Public DoNotFeedToPayroll As Boolean
        Public UseInBudgetCalcs As Boolean
        Public AssignAsRole As Boolean
        Public DoesNotFlowToEndOfDay As Boolean
        Public NegateForPayroll As Boolean
        Public Multiplier As Single
        Public LMFixRate As Boolean
        Public IsOpt As Boolean
        Public InclTrunc As Boolean
        Public NoCasLoad As Boolean
        Public MinHrs As Single
        Public MinIsPerPay As Boolean
        Public MinIsPerWeek As Boolean
        Public MaxHrs As Single
        Public MaxIsPerPay As Boolean
        Public MaxIsPerWeek As Boolean
        Public RoundUp As Boolean
        Public UseAltRate As Boolean
        Public PayrollCode As String
        Public AddPCToCol As String
        Public PCToAdd As Single
        Public isLeave As Boolean
        Public InclInHrsTot As Boolean
        Public ExclFromHrsPaid As Boolean
        Public AltBaseRate As String
        Public WLPayrollOnly As Boolean
        ''' <summary>
        ''' Defaults for columns built directly rather than through clColumns.Add: they count toward
        ''' the hours total, are not excluded from hours paid, and have no alternative base rate.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            InclInHrsTot = True 'default
            ExclFromHrsPaid = False
            AltBaseRate = ""
        End Sub
        ''' <summary>
        ''' Alias wins whenever it is not empty. For example, Name "OT15" with Alias "Overtime"
        ''' gives "Overtime", and with Alias "" gives "OT15". A Nothing Alias also falls back to
        ''' Name, because VB treats Nothing as equal to "" in this comparison.
        ''' </summary>
        Public Function NameOrAlias() As String
            If [Alias] <> "" Then
                Return [Alias]
            Else
                Return Name
            End If
        End Function
        ''' <summary>
        ''' Both conditions must hold to use AltBaseRate: UseAltRate is True and AltBaseRate is
        ''' neither Nothing nor empty. For example, UseAltRate True with AltBaseRate "Base2" gives
        ''' "Base2". UseAltRate False, or AltBaseRate "", gives Name.
        ''' </summary>
        Public Function NameOrAltBaseRate() As String
            If UseAltRate AndAlso AltBaseRate IsNot Nothing Then
                If AltBaseRate <> "" Then
                    Return AltBaseRate
                End If
            End If
            Return Name
        End Function
        ''' <summary>
        ''' Yields Name, not Alias, so any list or text built from ToString shows the internal name.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class
    ''' <summary>
    ''' For manual columns in timesheets.
    ''' </summary>
    <Serializable()>
    Public Class clManualCol
        ''' <summary>
        ''' Plain holder with no behaviour; every field starts at its type default (Nothing or
        ''' False).
        ''' </summary>
        Public Name As String
        Public IsDeduction As Boolean
        Public PayrollCode As String
        Public IsHours As Boolean
    End Class
    ''' <summary>
    ''' Collectionof rows in grid or spreadsheet.
    ''' </summary>
    <Serializable> _
    Public Class clRows
        Inherits List(Of clRow)

        ''' <summary>
        ''' Sort according to order in clStaff.staff collection.
        ''' </summary>
        Public Overloads Sub Sort(ByVal stfUse As clStaff, ByVal UseDisplayName As Boolean, ByVal ShowSurnameLast As Boolean,
                                  Optional ByVal ForceSurnameFirst As Boolean = False,
                                  Optional ByVal IncludePayrollCode As Boolean = False)
            ' The arguments are reordered when handed to RowSorter, whose constructor takes
            ' ForceSurnameFirst second and UseDisplayName fourth. Keep the two signatures in step
            ' when changing either one.
            MyBase.Sort(New RowSorter(stfUse, ForceSurnameFirst, ShowSurnameLast, UseDisplayName, IncludePayrollCode))
        End Sub
        <Serializable()> _
        Private Class RowSorter
            Implements IComparer(Of clRow)

            Private mbForceSurnameFirst As Boolean
            Private mbShowSurnameLast As Boolean
            Private mbUseDisplayName As Boolean
            Private mbIncludePayrollCode As Boolean
            Private mStaff As clStaff

            Public Sub New(ByVal stfUse As clStaff, ByVal ForceSurnameFirst As Boolean, ByVal ShowSurnameLast As Boolean,
                           ByVal UseDisplayName As Boolean,
                           ByVal IncludePayrollCode As Boolean)
                ' mStaff holds the result of Clone on the staff passed in, and every name lookup
                ' made during the sort goes through it.
                mStaff = Clone(Of clStaff)(stfUse)
                mbForceSurnameFirst = ForceSurnameFirst
                mbShowSurnameLast = ShowSurnameLast
                mbUseDisplayName = UseDisplayName
                mbIncludePayrollCode = IncludePayrollCode
            End Sub
            Public Function Compare(ByVal x As clRow, ByVal y As clRow) As Integer _
            Implements System.Collections.Generic.IComparer(Of clRow).Compare

                Dim sX As String
                Dim sY As String

                ' Each row's StaffCode is turned into a display string by StaffName, using the
                ' same flags for both rows, and the two strings are ordered with String.Compare.
                ' That compare is culture-sensitive and case-sensitive. Rows whose names format
                ' identically compare as equal, and List.Sort is not stable, so their relative
                ' order after sorting is not guaranteed.
                sX = StaffName(mStaff, mbUseDisplayName, mbShowSurnameLast, x.StaffCode, False, mbForceSurnameFirst, "", mbIncludePayrollCode)
                sY = StaffName(mStaff, mbUseDisplayName, mbShowSurnameLast, y.StaffCode, False, mbForceSurnameFirst, "", mbIncludePayrollCode)
                Return String.Compare(sX, sY)
            End Function
        End Class
        ''' <summary>
        ''' Always appends, even if StaffCode is already present. The new row is returned so the
        ''' caller can fill its Days directly.
        ''' </summary>
        Public Overloads Function Add(ByVal StaffCode As String, ByVal IsNonPayrollEntry As Boolean) As clRow
            Dim Rw As clRow
            Rw = New clRow
            Rw.StaffCode = StaffCode
            Rw.IsNonPayrollEntry = IsNonPayrollEntry
            MyBase.Add(Rw)
            Return Rw
        End Function
        ''' <summary>
        ''' First row whose StaffCode matches, or -1 when none matches or the list is empty.
        ''' </summary>
        Public Overloads Function IndexOf(ByVal StaffCode As String) As Integer
            Dim Pass As Integer
            For Pass = 0 To Me.Count - 1
                If Me.Item(Pass).StaffCode = StaffCode Then
                    Return Pass
                End If
            Next
            Return -1
        End Function
        ''' <summary>
        ''' Add new row, or return existing row of that name.
        ''' </summary>
        Public Overloads Function AddIfNew(ByVal StaffCode As String, ByVal IsNonPayrollEntry As Boolean) As clRow

            Dim iRow As Integer
            Dim Rw As clRow

            ' When a row already exists it is returned unchanged, and the IsNonPayrollEntry
            ' argument is ignored. It only takes effect on a newly added row.
            iRow = IndexOf(StaffCode)
            If iRow = -1 Then
                Rw = Add(StaffCode, IsNonPayrollEntry)
            Else
                Rw = Me.Item(iRow)
            End If
            Return Rw
        End Function
        ''' <summary>
        ''' Add new row, or return existing row of any name in MatchStaffCodes.
        ''' </summary>
        ''' <param name="MatchStaffCodes">Staff codes to match...all will be linked to StaffCode, so they're effectively aliases.</param>
        Public Overloads Function AddIfNew(ByVal StaffCode As String, ByVal MatchStaffCodes As List(Of String), ByVal IsNonPayrollEntry As Boolean) As clRow
            Dim index As Integer
            Dim Rw As clRow

            ' Codes are tried in list order, and the first one found returns its existing row,
            ' whatever StaffCode that row carries. StaffCode itself is looked up only if it
            ' appears in MatchStaffCodes. An empty list always adds a new row, and a Nothing list
            ' fails on Count.
            For index = 0 To MatchStaffCodes.Count - 1
                Dim iRow As Integer
                iRow = Me.IndexOf(MatchStaffCodes(index))
                If iRow <> -1 Then
                    Return Me.Item(iRow)
                End If
            Next
            Rw = Add(StaffCode, IsNonPayrollEntry)
            Return Rw
        End Function
        ''' <summary>
        ''' Call modSubmitted.AllocateSubmittedPaidShiftsToPayMinutes
        ''' </summary>
        Public Sub AllocatePaidShiftsToPayMinutes(Form As Form, SiteCode As String, StaffRec As clStaff.Entry, RowIndex As Integer,
                                     StartDate As Date,
                                     DayPHParts As List(Of List(Of clPeriod)),
                                     Columns As clColumns,
                                     LastTimesheet As clSubmitted,
                                     ByVal RosterToUseForFixedHoursSpread As clRoster,
                                     ByVal FourWeekBaseTS As EightFourTwoWeekBaseTS,
                                     subUse As clSubmitted,
                                     comingFromRoster As Boolean, isWeekly As Boolean,
                                     siteCustomisedAward As ObsaTo.Core.CustomisedAward)
            ' The pay spread must be filled from the roster and subUse before the call, since the
            ' allocation receives it ready-made. subUse is passed through as the submitted
            ' timesheet alongside StaffRec and RowIndex.
            Dim payspread As New clPaySpread
            payspread.Fill(RosterToUseForFixedHoursSpread, subUse)
            AllocateSubmittedPaidShiftsToPayMinutes(Form, SiteCode, StaffRec,
                                                        subUse, RowIndex, StartDate, DayPHParts, Columns,
                                                        LastTimesheet, payspread, FourWeekBaseTS, comingFromRoster, isWeekly, siteCustomisedAward)
        End Sub
    End Class
    ''' <summary>
    ''' For a self-contained timesheet...not any type of roster.
    ''' </summary>
    <Serializable()>
    Partial Public Class clRow
        Public StaffCode As String
        Public PayGroup As String
        Public IsNonPayrollEntry As Boolean
        ''' <summary>
        ''' Holds one clDay per day of a fourteen-day span, indices 0 to 13, created by the
        ''' constructor.
        ''' </summary>
        Public Days() As clDay
        Public rawAdjustments As List(Of Single)
        ''' <summary>
        ''' Left as Nothing by the constructor; it has to be assigned before its elements are read.
        ''' </summary>
        Public LongOTDayIndex() As Integer

        ''' <summary>
        ''' A row with fourteen empty days and no adjustments.
        ''' </summary>
        Public Sub New()
            ' ReDim Days(13) gives fourteen slots because VB array bounds are inclusive. Each slot
            ' gets its own clDay so that no element is Nothing.
            ReDim Days(13)
            For dayIndex As Integer = 0 To 13
                Days(dayIndex) = New clDay
            Next
            rawAdjustments = New List(Of Single)
        End Sub

        ''' <summary>
        ''' True if it has some significant adjustments in it
        ''' </summary>
        Public ReadOnly Property HasAdjustments As Boolean
            Get
                ' Zero entries do not count as adjustments. For example, {0, 0, 1.5} gives True,
                ' while {0, 0}, an empty list, or a list set to Nothing gives False.
                If rawAdjustments Is Nothing Then
                    Return False
                End If
                For i As Integer = 0 To rawAdjustments.Count - 1
                    If rawAdjustments(i) <> 0 Then Return True
                Next
                Return False
            End Get
        End Property
        ''' <summary>
        ''' Identifies the row by StaffCode only, not by name or pay group.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return StaffCode
        End Function
    End Class

End Class
End Namespace
