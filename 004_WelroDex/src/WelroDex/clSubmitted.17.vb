' These are nested data holders for a submitted timesheet. Item.Add folds each cost into one
' PayGroupDetail row per pay group and department, and counts each staff code once through
' StaffCodesCounted. clsTsMinutes keeps a fixed 14-day grid of clDay objects, each with a
' per-column minutes array that grows on demand, and sums it by column, by day or in total.
' clWageRate keeps alternate hourly rates in a list searched by column name, and AddDetail merges
' incoming rates through that lookup. The rest are small records for accruals, locations, roles,
' terminations and daily sales.
Imports System.Web.Script.Serialization

Namespace WelroDex

    Partial Public Class clSubmitted
        Partial Public Class TimeCosts
            Partial Public Class Item

                ''' <summary>
                ''' Adds a cost to the row whose PayGroup and Department both match, or appends a
                ''' new row. For example, staff "A" costing 10 in (G1, D1) and then 5 in (G1, D2)
                ''' gives two rows: cost 10 with count 1, and cost 5 with count 0.
                ''' </summary>
                Public Sub Add(StaffCode As String, PayGroup As String, Cost As Single, Department As String)
                    Dim StaffCount As Integer
                    Dim PayGroupDetail As PayGroupDetail
                    Dim i As Integer
                    Dim full As Integer

                    StaffCount = 0
                    ' VB string comparison treats Nothing as "", so a Nothing or empty staff code
                    ' adds cost but never staff count.
                    If StaffCode <> "" Then
                        'Count number of staff by this PayGroup alone, not Department
                        If Not StaffCodesCounted.Contains(StaffCode) Then
                            StaffCodesCounted.Add(StaffCode)
                            StaffCount = 1
                        End If
                    End If

                    ' Linear search in which the first row matching both keys takes the cost.
                    full = Me.PayGroupDetail.Count - 1
                    For i = 0 To full
                        If Me.PayGroupDetail.Item(i).PayGroup = PayGroup Then
                            If Me.PayGroupDetail.Item(i).Department = Department Then
                                Me.PayGroupDetail.Item(i).Cost += Cost
                                Me.PayGroupDetail.Item(i).StaffCount += StaffCount
                                ' Leaving here prevents the fall-through that would append a
                                ' duplicate row for the same pair.
                                Exit Sub
                            End If
                        End If
                    Next

                    ' No matching pair was found, so the new row starts with this call's cost and
                    ' count.
                    PayGroupDetail = New PayGroupDetail
                    PayGroupDetail.PayGroup = PayGroup
                    PayGroupDetail.Department = Department
                    PayGroupDetail.Cost = Cost
                    PayGroupDetail.StaffCount = StaffCount

                    Me.PayGroupDetail.Add(PayGroupDetail)
                End Sub

            End Class

            ''' <summary>
            ''' One aggregated row per pay group and department pair; StaffCount only ever rises
            ''' through Item.Add.
            ''' </summary>
            Public Class PayGroupDetail

                Public PayGroup As String
                Public Department As String
                Public Cost As Single
                Public StaffCount As Integer
                Public Sub New()
                    StaffCount = 0
                End Sub

            End Class
        End Class

        ''' <summary>
        ''' Plain value record filled entirely by its constructor.
        ''' </summary>
        Public Class clAPIAccrual
            Public Minutes As Single
            Public EffectiveDate As DateTime
            Public Comment As String
            Public Sub New(Minutes As Single, EffectiveDate As Date, Comment As String)
                Me.Minutes = Minutes
                Me.EffectiveDate = EffectiveDate
                Me.Comment = Comment
            End Sub
        End Class

        ''' <summary>
        ''' Minutes is not set by the constructor and starts at 0 until a caller adds to it.
        ''' </summary>
        Public Class clLocMinutes
            Public SiteName, LocationID As String
            Public Minutes As Single
            Public Sub New(SiteName As String, LocationID As String)
                Me.SiteName = SiteName
                Me.LocationID = LocationID
            End Sub
        End Class

        Public Class clRoleMinutes
            Public RoleName As String
            Public NonOTMinutes As Single
            Public OTMinutes As Single
            Public Sub New(RoleName As String)
                Me.RoleName = RoleName
            End Sub
        End Class

        ''' <summary>
        ''' Minutes for one department and allowance line over a two-week period, held as 14 days
        ''' with one Single per column per day.
        ''' </summary>
        Public Class clsTsMinutes
            Public Department As String
            Public Allowance As String
            Public ReallocatedFrom As String
            Public Class clDay
                ''' <summary>
                ''' Remains Nothing until the first read or write, and is indexed by column number.
                ''' </summary>
                Private _columnMinutes() As Single
                ''' <summary>
                ''' Returns 0 for a day whose columns were never touched.
                ''' </summary>
                Public Function getColMinutes() As Single     'Total minutes on this date over all columns
                    Dim i As Integer
                    Dim ColSum As Single
                    Dim Col() As Single
                    If _columnMinutes IsNot Nothing Then
                        i = 0
                        Col = _columnMinutes
                        ColSum = 0
                        While i < Col.Length
                            ColSum = ColSum + Col(i)
                            i = i + 1
                        End While
                        Return ColSum
                    End If
                    Return 0
                End Function
                ''' <summary>
                ''' A read on an unallocated day allocates ColIndex+1 zeroed slots. A read past the
                ''' current length returns 0 without growing, so Get(3) on a fresh day gives 4
                ''' slots, and a later Get(6) returns 0 with 4 slots kept.
                ''' </summary>
                Default Public Property Minutes(ColIndex As Integer) As Single
                    Get
                        If _columnMinutes Is Nothing Then
                            ReDim _columnMinutes(ColIndex)
                        End If
                        If ColIndex < _columnMinutes.Length Then
                            Return _columnMinutes(ColIndex)
                        End If
                        Return 0
                    End Get
                    Set(value As Single)
                        If _columnMinutes Is Nothing Then
                            ReDim _columnMinutes(ColIndex)
                        End If
                        ' ReDim Preserve grows the array to ColIndex+1 and keeps earlier values;
                        ' setting column 5 on a 4-slot day leaves 6 slots with slot 4 at 0.
                        If ColIndex >= _columnMinutes.Length Then
                            ReDim Preserve _columnMinutes(ColIndex)
                        End If
                        _columnMinutes(ColIndex) = value
                    End Set
                End Property
            End Class
            ''' <summary>
            ''' This holds 14 days, index 0 to 13, over two weeks, each created empty with the entry.
            ''' </summary>
            Public Days(13) As clDay

            ''' <summary>
            ''' Filling every slot means Days(i) is never Nothing for indexes 0 to 13.
            ''' </summary>
            Public Sub New()
                For iDay As Integer = 0 To 13
                    Days(iDay) = New clDay
                Next
            End Sub

            ''' <summary>
            ''' The column's minutes over the 14 days, each day's figure rounded to whole minutes
            ''' before it is added, so the total matches the daily figures shown.
            ''' </summary>
            Public Function GetRoundedMinutesByDay(ColIndex As Integer) As Single
                Dim ColSum As Single
                For iDay As Integer = 0 To 13
                    ' Math.Round uses round-half-to-even here, so 2.5 becomes 2 and 3.5 becomes 4;
                    ' days of 10.5 and 11.5 add up to 10 + 12 = 22.
                    ColSum += CSng(Math.Round(Days(iDay).Minutes(ColIndex)))
                Next
                Return ColSum
            End Function
            ''' <summary>
            ''' The list holds 14 entries in day order, each one the sum of that day's minutes
            ''' across all its columns.
            ''' </summary>
            Public Function totalMinutesByColumn() As List(Of Single)
                Dim _totalMinutesByColumn As New List(Of Single) 'Sum up for each column
                Dim iDay As Integer

                For iDay = 0 To 13                                              'Sums up weekly columns for the period,
                    _totalMinutesByColumn.Add(Days(iDay).getColMinutes)         'So a total across both weeks by column
                Next

                Return _totalMinutesByColumn
            End Function

            ''' <summary>
            ''' Unrounded sum of one column over the 14 days. Reading through the indexer can
            ''' allocate arrays on days never written.
            ''' </summary>
            Public Function TotalMinutes(ColIndex As Integer) As Single         'Sums up for one column
                Dim iDay As Integer
                Dim ColSum As Single

                For iDay = 0 To 13
                    ColSum = ColSum + Days(iDay).Minutes(ColIndex)
                Next
                Return ColSum
            End Function
            ''' <summary>
            ''' Adds every column of every day, so it equals the sum of the totalMinutesByColumn
            ''' entries.
            ''' </summary>
            Public Function TotalMinutes() As Single                            'Sums up also for all columns
                Dim iDay As Integer
                Dim ColSum As Single

                For iDay = 0 To 13
                    ColSum = ColSum + Days(iDay).getColMinutes
                Next
                Return ColSum
            End Function
        End Class


        <Serializable()>
        Public Class clWageRate

            Public StaffCode As String
            Public BaseHourlyRate As Single
            Public ChangedSinceLastTS As Boolean
            ''' <summary>
            ''' Stays Nothing until the first alternate rate is set; entries are keyed by Column.
            ''' </summary>
            Public rawAHRateByStaff As List(Of clStaff.clAltRate)
            ''' <summary>
            ''' Returns the rate of the first entry whose Column matches, or 0 when there is no
            ''' match, so a missing column cannot be told apart from a stored rate of 0.
            ''' </summary>
            Default Public Property AltHourlyRateByStaffMember(ForColumnName As String) As Single
                Get
                    Dim iCol, nCols As Integer
                    If rawAHRateByStaff IsNot Nothing Then
                        nCols = rawAHRateByStaff.Count - 1
                        iCol = 0
                        While iCol <= nCols
                            If rawAHRateByStaff(iCol).Column = ForColumnName Then
                                Return rawAHRateByStaff(iCol).Rate
                            End If
                            iCol = iCol + 1
                        End While
                    End If
                    Return 0
                End Get
                Set(value As Single)
                    Dim iCol, nCols As Integer
                    Dim AltRate As clStaff.clAltRate
                    ' The list is created only when it is first written.
                    If rawAHRateByStaff Is Nothing Then
                        rawAHRateByStaff = New List(Of clStaff.clAltRate)
                    End If
                    nCols = rawAHRateByStaff.Count - 1
                    iCol = 0
                    While iCol <= nCols
                        If rawAHRateByStaff(iCol).Column = ForColumnName Then
                            rawAHRateByStaff(iCol).Rate = value
                            ' An existing column is overwritten in place, which keeps one entry
                            ' per column name.
                            Exit Property
                        End If
                        iCol = iCol + 1
                    End While
                    AltRate = New clStaff.clAltRate
                    AltRate.Column = ForColumnName
                    AltRate.Rate = value
                    rawAHRateByStaff.Add(AltRate)
                End Set
            End Property
            ''' <summary>
            ''' Overwrites the base rate, email and change flags. Alternate rates are merged, so
            ''' columns already held but absent from the input keep their old rates. If the input
            ''' repeats a column, the later rate wins: inputs (X, 5) and (X, 7) leave X at 7.
            ''' </summary>
            Public Sub AddDetail(BaseHourlyRate As Single, _
                                 ChangedSinceLastTimesheet As Boolean, _
                                 AltHourlyRatesByStaffMember As List(Of clStaff.clAltRate), _
                                 Email As String, _
                                 EmailChanged As Boolean)
                Dim iCol, nCols As Integer
                Me.BaseHourlyRate = BaseHourlyRate
                Me.ChangedSinceLastTS = ChangedSinceLastTimesheet

                ' A Nothing list leaves existing alternate rates unchanged.
                If AltHourlyRatesByStaffMember IsNot Nothing Then
                    nCols = AltHourlyRatesByStaffMember.Count - 1
                    iCol = 0
                    While iCol <= nCols
                        Me.AltHourlyRateByStaffMember(AltHourlyRatesByStaffMember(iCol).Column) = AltHourlyRatesByStaffMember(iCol).Rate
                        iCol = iCol + 1
                    End While
                End If
                Me.Email = Email
                Me.EmailChangedSinceLastTS = EmailChanged
            End Sub
            Public Email As String
            Public EmailChangedSinceLastTS As Boolean
        End Class
        ''' <summary>
        ''' Records the date a staff code's termination takes effect.
        ''' </summary>
        <Serializable()>
        Public Class clTerm
            Public StaffCode As String
            Public TermDate As DateTime
        End Class

        <Serializable()>
        Partial Public Class clDailySales
            Public Day As Integer
            Public Department As String
            Public ActualSales As Single
        End Class

    End Class
End Namespace
