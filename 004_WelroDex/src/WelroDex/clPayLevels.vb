' Holds named pay levels, each carrying hourly rates per pay split, with a current set and a
' future set. A lookup starts at IndexOf, which picks a level by name, pay group and batch,
' falling back to levels whose values are blank. The caller then uses that level's GetHourlyRate
' or SetHourlyRate, which find the split by name in the current or future list and pass the work
' to the split's age-banded arrays. Setting a rate for a split name not yet present appends a new
' split, so the write is not lost. The split arrays are created with eight slots when first
' needed, so a new split needs no setup before SetBaseHourlyRateAtAge.
Namespace WelroDex
<Serializable()> Public Class clPayLevels
    Inherits List(Of clLevel)
    Public Audit As clAudit

    Public Sub New()
        Audit = New clAudit
    End Sub

#Region "New Pay Splits"
    ''' <summary>
    ''' One pay split's rates: eight age slots, a mapping string for each slot, and a flag passed
    ''' back to callers telling them to use the employee's own rate.
    ''' </summary>
    <Serializable()> Public Class clSplit
        Public SplitName As String
        Public UseEmpRate As Boolean

        ''' <summary>
        ''' Slot 0 covers age 14 and under, slots 1 to 6 cover ages 15 to 20, and slot 7 covers 21
        ''' and over; a level that is not age based uses only slot 0.
        ''' </summary>
        Public rawAgeBasedHourlyRates() As Single
        Public rawAltBaseHourlyRates() As Single
        Public rawMappings() As String

        ''' <summary>
        ''' Reads the rate and mapping from the slot chosen by age, or from slot 0 whatever the age
        ''' when IsAgeBased is False.
        ''' </summary>
        Public Function GetBaseHourlyRateAtAge(ByVal Age As Integer, ByVal IsAgeBased As Boolean, ByRef outMapping As String) As Single
            If rawAltBaseHourlyRates Is Nothing Then
                rawAltBaseHourlyRates = New Single(7) {}
            End If
            If rawMappings Is Nothing Then
                rawMappings = New String(7) {}
            End If
            If IsAgeBased Then
                If Age < 21 Then
                    If Age <= 14 Then
                        GetBaseHourlyRateAtAge = rawAgeBasedHourlyRates(0)
                        outMapping = rawMappings(0)
                    Else
                        ' Ages 15 to 20 map straight to slots 1 to 6; for example, age 17 gives 17
                        ' - 14 = 3.
                        GetBaseHourlyRateAtAge = rawAgeBasedHourlyRates(Age - 14)
                        outMapping = rawMappings(Age - 14)
                    End If
                Else
                    GetBaseHourlyRateAtAge = rawAgeBasedHourlyRates(7)
                    outMapping = rawMappings(7)
                End If
            Else
                GetBaseHourlyRateAtAge = rawAgeBasedHourlyRates(0)
                outMapping = rawMappings(0)
            End If
        End Function

        ''' <summary>
        ''' Picks the slot the same way as GetBaseHourlyRateAtAge, so a value set for one age is
        ''' read back for every age in that band; setting age 25 fills slot 7, which ages 21 and 40
        ''' also read.
        ''' </summary>
        Public Sub SetBaseHourlyRateAtAge(ByVal Age As Integer, ByVal IsAgeBased As Boolean, ByVal Mapping As String, ByVal Value As Single)
            If rawAgeBasedHourlyRates Is Nothing Then rawAgeBasedHourlyRates = New Single(7) {}
            If rawAltBaseHourlyRates Is Nothing Then
                rawAltBaseHourlyRates = New Single(7) {}
            End If
            If rawMappings Is Nothing Then
                rawMappings = New String(7) {}
            End If
            If IsAgeBased Then
                If Age < 21 Then
                    If Age <= 14 Then
                        rawAgeBasedHourlyRates(0) = Value
                        rawMappings(0) = Mapping
                    Else
                        rawAgeBasedHourlyRates(Age - 14) = Value
                        rawMappings(Age - 14) = Mapping
                    End If
                Else
                    rawAgeBasedHourlyRates(7) = Value
                    rawMappings(7) = Mapping
                End If
            Else
                rawAgeBasedHourlyRates(0) = Value
                rawMappings(0) = Mapping
            End If
        End Sub
    End Class
#End Region

#Region "IndexOf(name)"
    ''' <summary>
    ''' Each item is tested against three rules before the loop moves on: exact name and pay group;
    ''' then name with a blank item pay group; then name with both pay group and batch blank. An
    ''' empty Batch argument accepts any batch under the first two rules. Because the rules run per
    ''' item, the first item in list order that meets any rule is returned. VB string equality
    ''' treats Nothing as "", so levels made by Add, which have no pay group, count as blank.
    ''' </summary>
    Public Shadows Function IndexOf(ByVal Name As String, ByVal PayGroup As String, ByVal Batch As String) As Integer
        Dim i As Integer

        For i = 0 To Me.Count - 1
            If Me.Item(i).Name = Name Then
                If Me.Item(i).PayGroup = PayGroup Then
                    If Me.Item(i).Batch = Batch OrElse Batch = "" Then
                        Return i
                    End If
                End If
            End If
            If Me.Item(i).Name = Name Then
                If Me.Item(i).PayGroup = "" Then
                    If Me.Item(i).Batch = Batch OrElse Batch = "" Then
                        Return i
                    End If
                End If
            End If
            If Me.Item(i).Name = Name Then
                If Me.Item(i).PayGroup = "" Then
                    If Me.Item(i).Batch = "" Then
                        Return i
                    End If
                End If
            End If
        Next

        ' No level with this name fits any rule.
        Return -1
    End Function
#End Region

#Region "New Level"
    ''' <summary>
    ''' One pay level. IsAgeBased decides how its splits pick age slots. The current and future
    ''' split lists are kept apart, and ForFuture chooses which one a call reads or writes.
    ''' </summary>
    <Serializable()> Public Class clLevel
        Public ActualRateChange As enmActualRateChange
        Public Name As String
        Public PayGroup As String
        Public IsAgeBased As Boolean
        Public RatesByPaySplit As List(Of clSplit)
        Public FutureRatesByPaySplit As List(Of clSplit)
        Public StartDateForFutureRates As Date
        Public UseFutureRates As Boolean
        Public Batch As String

        Public Sub New()
            RatesByPaySplit = New List(Of clSplit)
            FutureRatesByPaySplit = New List(Of clSplit)
        End Sub

        ''' <summary>
        ''' The first split whose name matches answers the call; outUseEmpRate is cleared first so
        ''' that a miss reports False.
        ''' </summary>
        Public Function GetHourlyRate(ByVal Age As Integer, ByVal SplitName As String, ByVal ForFuture As Boolean, ByRef outUseEmpRate As Boolean, ByRef outMapping As String) As Single
            Dim i As Integer

            outUseEmpRate = False
            If ForFuture Then
                For i = 0 To FutureRatesByPaySplit.Count - 1
                    If FutureRatesByPaySplit.Item(i).SplitName = SplitName Then
                        outUseEmpRate = FutureRatesByPaySplit.Item(i).UseEmpRate
                        Return FutureRatesByPaySplit.Item(i).GetBaseHourlyRateAtAge(Age, IsAgeBased, outMapping)
                    End If
                Next
            Else
                For i = 0 To RatesByPaySplit.Count - 1
                    If RatesByPaySplit.Item(i).SplitName = SplitName Then
                        outUseEmpRate = RatesByPaySplit.Item(i).UseEmpRate
                        Return RatesByPaySplit.Item(i).GetBaseHourlyRateAtAge(Age, IsAgeBased, outMapping)
                    End If
                Next
            End If

            ' No split has that name: the rate is 0 and outMapping keeps whatever the caller
            ' passed in.
            Return 0
        End Function

        ''' <summary>
        ''' Updates the first split with this name in the chosen list, or appends a new one when
        ''' none matches, so calls for different ages fill one split instead of adding duplicates.
        ''' </summary>
        Public Sub SetHourlyRate(ByVal Age As Integer, ByVal SplitName As String, ByVal ForFuture As Boolean, ByVal UseEmpRate As Boolean, ByVal Mapping As String, ByVal Value As Single)
            Dim S As clSplit
            Dim i As Integer

            If ForFuture Then
                For i = 0 To FutureRatesByPaySplit.Count - 1
                    If FutureRatesByPaySplit.Item(i).SplitName = SplitName Then
                        FutureRatesByPaySplit.Item(i).SetBaseHourlyRateAtAge(Age, IsAgeBased, Mapping, Value)
                        FutureRatesByPaySplit.Item(i).UseEmpRate = UseEmpRate
                        Exit Sub
                    End If
                Next
                S = New clSplit
                S.SplitName = SplitName
                S.SetBaseHourlyRateAtAge(Age, IsAgeBased, Mapping, Value)
                S.UseEmpRate = UseEmpRate
                FutureRatesByPaySplit.Add(S)
                Exit Sub
            End If

            For i = 0 To RatesByPaySplit.Count - 1
                If RatesByPaySplit.Item(i).SplitName = SplitName Then
                    RatesByPaySplit.Item(i).SetBaseHourlyRateAtAge(Age, IsAgeBased, Mapping, Value)
                    RatesByPaySplit.Item(i).UseEmpRate = UseEmpRate
                    Exit Sub
                End If
            Next
            S = New clSplit
            S.SplitName = SplitName
            S.SetBaseHourlyRateAtAge(Age, IsAgeBased, Mapping, Value)
            S.UseEmpRate = UseEmpRate
            RatesByPaySplit.Add(S)
        End Sub
    End Class
#End Region

#Region "New Level"
    ''' <summary>
    ''' Builds and appends a level with no splits and no pay group, and returns it so the caller can
    ''' add rates through SetHourlyRate.
    ''' </summary>
    Public Function Add(ByVal Name As String, ByVal IsAgeBased As Boolean, ByVal Batch As String) As clLevel
        Dim L As New clLevel
        L.Name = Name
        L.IsAgeBased = IsAgeBased
        L.Batch = Batch
        MyBase.Add(L)
        Return L
    End Function

    ''' <summary>Adds a level that is already filled in.</summary>
    Public Sub Add(ByVal Item As clLevel)
        MyBase.Add(Item)
    End Sub
#End Region
End Class
End Namespace
