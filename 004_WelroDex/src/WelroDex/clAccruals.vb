' Keeps time-accrual adjustments grouped by staff code and then by accrual name, each group
' holding a list of adjustments. AddAdjustment finds the staff entry and the accrual with linear
' searches, creates either one when it is missing, and appends the new adjustment. Adjustments
' stay in the order they were added. SortAdjustments walks the entries and their accruals and
' orders each adjustment list by its Effective date.
Namespace WelroDex
<Serializable()> Partial Public Class clAccruals
    Public Audit As clAudit
    Public EndDateOfLastTSProcessed As Date
    ' Implementation
    Public Entries As List(Of clEntry)
    ''' <summary>
    ''' Both lists are created here, so AddAdjustment can look up and append without checking for
    ''' Nothing.
    ''' </summary>
    Public Sub New()
        Audit = New clAudit
        Entries = New List(Of clEntry)
    End Sub
    <Serializable()> Public Class clEntry
        Public StaffCode As String
        Public Accruals As List(Of clAccrual)
        Public Sub New()
            Accruals = New List(Of clAccrual)
        End Sub
        Public Overrides Function ToString() As String
            Return StaffCode
        End Function

        Public Sub SortAdjustments()
            Dim i As Integer
            For i = 0 To Me.Accruals.Count - 1
                Me.Accruals(i).SortAdjustments()
            Next
            Return
        End Sub
        ''' <summary>
        ''' This is a linear search that returns the index of the first accrual whose Name equals
        ''' the argument, or -1 if none does.
        ''' </summary>
        Public Function IndexOfAccrual(ByVal Accrual As String) As Integer
            Dim i As Integer
            For i = 0 To Me.Accruals.Count - 1
                If Me.Accruals(i).Name = Accrual Then Return i
            Next i
            Return -1
        End Function
    End Class
    <Serializable()> Public Class clAccrual
        Public Name As String
        Public Adjustments As List(Of clAdjust)
        Public Sub New()
            ' Set interior values
            Me.Adjustments = New List(Of clAdjust)
        End Sub
        Public Overrides Function ToString() As String
            Return Me.Name
        End Function
        Public Sub SortAdjustments()
            Me.Adjustments.Sort(New AdjustmentDateComparer)
            Return
        End Sub
        ''' <summary>
        ''' The comparer orders adjustments by Effective, earliest first. List.Sort is not stable,
        ''' so adjustments with the same date may end up in any order relative to each other.
        ''' </summary>
        Private Class AdjustmentDateComparer : Implements System.Collections.Generic.IComparer(Of clAccruals.clAdjust)
            Public Function Compare(ByVal a As WelroDex.clAccruals.clAdjust, ByVal b As WelroDex.clAccruals.clAdjust) As Integer Implements System.Collections.Generic.IComparer(Of WelroDex.clAccruals.clAdjust).Compare
                Return a.Effective.CompareTo(b.Effective)
            End Function
        End Class
    End Class
    <Serializable()> Partial Public Class clAdjust
        Public Type As enmAdjustType
        Public Minutes As Single
        Public Effective As Date
        Public Comment As String
        Public FromTimesheet As Boolean
        Public TimesheetEndDate As Date
        Public IsDay As Boolean
        Public IsWeek As Boolean
        ''' <summary>
        ''' This constructor leaves the other fields at their defaults, so Minutes is 0 and Comment
        ''' is Nothing.
        ''' </summary>
        Public Sub New()
            IsDay = False
            IsWeek = False
        End Sub
        Public Sub New(ByVal Type As enmAdjustType, ByVal Minutes As Single, ByVal Effective As Date, ByVal Comment As String,
                       ByVal FromTimesheet As Boolean, ByVal TimesheetEndDate As Date, ByVal IsDay As Boolean, ByVal IsWeek As Boolean)
            Me.Type = Type
            Me.Minutes = Minutes
            Me.Effective = Effective
            Me.Comment = Comment
            Me.FromTimesheet = FromTimesheet
            Me.TimesheetEndDate = TimesheetEndDate
            Me.IsDay = IsDay
            Me.IsWeek = IsWeek
        End Sub
        Public Overrides Function ToString() As String
            Return Format(Me.Effective, StringTable.StringTable.GetMessageText(22826)) & StringTable.StringTable.GetMessageText(25846) & Me.Type.ToString & StringTable.StringTable.GetMessageText(4832) & Me.GetHourWeekDayText
        End Function
        ''' <summary>
        ''' IsDay is tested first, so an adjustment with both flags set is shown as days. With IsDay
        ''' or IsWeek set, Minutes is printed unscaled. Otherwise it is divided by 60, so 90 minutes
        ''' prints as 1.5 hours.
        ''' </summary>
        Private Function GetHourWeekDayText() As String
            If Me.IsDay Then
                Return Format(Me.Minutes, StringTable.StringTable.GetMessageText(4932)) & StringTable.StringTable.GetMessageText(23886)
            Else
                If Me.IsWeek Then
                    Return Format(Me.Minutes, StringTable.StringTable.GetMessageText(4932)) & StringTable.StringTable.GetMessageText(1024492)
                Else
                    Return Format(Me.Minutes / 60, StringTable.StringTable.GetMessageText(4932)) & StringTable.StringTable.GetMessageText(242170)
                End If
            End If
        End Function
    End Class
    ''' <summary>
    ''' AddAdjustment never adds a second entry or accrual with a name it already holds, because it
    ''' searches before creating. Any duplicates can therefore only come from direct changes to the
    ''' lists.
    ''' </summary>
    Public Sub AddAdjustment(ByVal staffCode As String, ByVal accrualName As String, ByVal type As enmAdjustType, ByVal minutes As Single, ByVal effective As Date, ByVal comment As String, ByVal fromTimesheet As Boolean, ByVal timesheetEndDate As Date, ByVal isDay As Boolean, ByVal isWeek As Boolean)
        Dim i As Integer
        Dim k As Integer
        Dim acc As clAccrual
        Dim ent As clEntry
        i = Me.IndexOfEntry(staffCode)
        If i = -1 Then
            ' New staff
            ent = New clEntry
            ent.StaffCode = staffCode
            Me.Entries.Add(ent)
            ' A new entry is appended at the end, so its index is Count - 1. Later steps reuse the
            ' same index i for found and new entries alike.
            i = Me.Entries.Count - 1
        End If
        k = Me.Entries(i).IndexOfAccrual(accrualName)
        If k = -1 Then
            ' New accrual
            acc = New clAccrual
            acc.Name = accrualName
            Me.Entries(i).Accruals.Add(acc)
            ' The same rule applies to a new accrual: it goes at the end of its entry's Accruals
            ' list.
            k = Me.Entries(i).Accruals.Count - 1
        End If
        ' Finally, add it
        Me.Entries(i).Accruals(k).Adjustments.Add(New clAdjust(type, minutes, effective, comment, fromTimesheet, timesheetEndDate, isDay, isWeek))
        Return
    End Sub
    ''' <summary>
    ''' This returns the first entry whose StaffCode matches, or -1 when the staff code is absent.
    ''' AddAdjustment uses that -1 as its signal to create a new entry.
    ''' </summary>
    Public Function IndexOfEntry(ByVal StaffCode As String) As Integer
        Dim i As Integer
        For i = 0 To Me.Entries.Count - 1
            If Me.Entries(i).StaffCode = StaffCode Then Return i
        Next i
        Return -1
    End Function
    Public Sub SortAdjustments()
        Dim i As Integer, cnt As Integer
        ' When Entries is empty, cnt is -1 and the loop body does not run.
        cnt = Me.Entries.Count - 1
        For i = 0 To cnt
            Me.Entries(i).SortAdjustments()
        Next i
        Return
    End Sub
End Class
End Namespace
