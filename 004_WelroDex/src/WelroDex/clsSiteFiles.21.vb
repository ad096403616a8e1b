' Holds two serializable helper classes nested in clsSiteFiles: a fixed table of fourteen sales,
' wage and labour-hour figures addressed by an enum, and a cache record that stores a function's
' parameters and its result. The sales table keeps its values and two sets of column labels in
' parallel arrays, all indexed by the same enum. The cache record timestamps every parameter or
' result assignment. CacheDirty compares a new call's arguments with the stored parameters and
' treats results older than five minutes as stale.
Imports System.Data.Odbc
Imports WelroDex.clsSiteFiles
Imports WelroDex.modAPI
Imports SolriNia.clsAPICommon
Imports WelroDex.modCommon
Imports WelroDex.clsSiteFiles.RosterImportExport
Imports WelroDex.cAPIExt
Imports SolriNia.comms
Imports SolriNia.Core
Namespace WelroDex
Partial Public Class clsSiteFiles

#Region "Classes"
    <Serializable()>
    Public Class clSalesInfo

#Region "constructor"
        Sub New()
            Dim y As Integer

            ' ReDim to 13 gives indices 0 to 13, one slot for each of the fourteen eSalesCols
            ' members; both label arrays below also have fourteen entries in the same order.
            ReDim Values(13)

            _columnNames = New String() {"Projected Sales", "Actual Sales", "Variance", "Projected Wages", "Actual Wages", "Variance", "Projected Wage%", "Wage% actual", "Variance", "Roster hours", "Labour Hours", "Variance", "Projected Sales/Labour Hour", "Actual Sales/Labour Hour"}

            _gpColumnNames = New String() {"Proj. Sales$", "Act. Sales$", "Variance", "Projected Wages", "Actual Wages", "Variance", "Projected Wage%", "Wage% actual", "Variance", "Roster hours", "Labour Hours", "Variance", "Proj Sales$/Lab hr", "Act Sales$/Lab hr"}

            For y = 0 To Values.Length - 1
                Values(y) = 0
            Next

        End Sub
#End Region

#Region "enums"
        <Serializable()>
        Public Enum eSalesCols
            ''' <summary>
            ''' Each member is an index into Values and into both label arrays, so adding a member
            ''' needs a new slot and a label in each array.
            ''' </summary>
            Projected_Sales = 0
            Actual_Sales
            Sales_Variance
            Projected_Wages
            Actual_Wages
            Wage_Variance
            Projected_Wage_PercTimes100
            Actual_Wage_PercTimes100
            Wage_Pcnt_Variance
            Roster_Hours
            Actual_Hours
            Hours_Variance
            Projected_Sales_Divided_By_Labour_Hour
            Actual_Sales_Divided_By_Labour_Hour
        End Enum
#End Region

#Region "Class variables"
        Private Values() As Single
        Private _columnNames() As String
        Private _gpColumnNames() As String
#End Region

#Region "Class functions"
        ''' <summary>
        ''' UseGP selects the shorter label set; an index outside the enum range throws from the
        ''' array access rather than returning a default.
        ''' </summary>
        Public Function EnumWording(ByVal Index As eSalesCols, ByVal UseGP As Boolean) As String
            If UseGP = True Then
                Return _gpColumnNames(Index)
            Else
                Return _columnNames(Index)
            End If
        End Function
#End Region

#Region "Public Properties"
        ''' <summary>
        ''' Default property, so callers read and write a figure as info(eSalesCols.Actual_Sales).
        ''' </summary>
        Default Public Property Salesinfo(ByVal WhichEntry As eSalesCols) As Single
            Get
                Return Values(WhichEntry)
            End Get
            Set(ByVal value As Single)
                Values(WhichEntry) = value
            End Set
        End Property
#End Region

    End Class

    <Serializable()>
    Partial Public Class clCachedFunctionValues

#Region "class variables"
        Public FunctionID As String = ""
        Public mFunctionParams As clUnSortedList(Of String, Object)
        Public mFunctionResult As Object = Nothing
        Public mIsSet As Boolean = False
        Public mNoParams As Integer = 0
        ''' <summary>
        ''' Set by both the FunctionResult and Params setters; CacheDirty measures the result's age
        ''' from this value.
        ''' </summary>
        Private mLastUpdated As Date = Nothing
#End Region

#Region "constructor"
        Public Sub New(ByVal FunctionId As String, ByVal NumberOfVars As Integer)
            Me.FunctionID = FunctionId
            mFunctionParams = New clUnSortedList(Of String, Object)
            mIsSet = False
            mNoParams = NumberOfVars
        End Sub
#End Region

#Region "public functions"
        ''' <summary>
        ''' Type names are compared first, so Integer 5 against Long 5 gives False (Int32 against
        ''' Int64). Matching types fall through to a late-bound = comparison or to Equals, and any
        ''' exception along the way gives False.
        ''' </summary>
        Public Function ItemsAreSame(ByVal Item1 As Object, ByVal Item2 As Object) As Boolean
            ItemsAreSame = True
            Try

                If Not Item1.GetType.Name = Item2.GetType.Name Then
                    Return False
                ElseIf Item1.GetType.IsValueType = Item2.GetType.IsValueType Then
                    'should be able to check objects by values.
                    Return Item1 = Item2
                ElseIf Item1 Is Nothing And Item2 Is Nothing Then
                    Return True
                ElseIf TypeOf Item1 Is String Then
                    If Item1 IsNot Nothing And Item2 Is Nothing Then
                        Return False
                    ElseIf Item2 IsNot Nothing And Item1 Is Nothing Then
                        Return False
                    Else
                        Return Item1 = Item2
                    End If
                Else
                    Try
                        If Item1.Equals(Item2) Then
                            Return True
                        Else
                            Return False
                        End If
                    Catch ex As Exception
                        Return False
                    End Try
                End If
            Catch ex As Exception
                Return False
            End Try
        End Function
#End Region

        Public Property FunctionResult() As Object
            Get
                Return mFunctionResult
            End Get
            Set(ByVal value As Object)
                mFunctionResult = value
                mLastUpdated = Now
            End Set
        End Property

        Default Public Property Params(ByVal ParamName As String) As Object
            Get
                ' Returns Nothing until the setter has stored at least one parameter, and also for
                ' any name that was never stored.
                If Not mIsSet Then Return Nothing
                If mFunctionParams.ContainsKey(ParamName) Then
                    Return mFunctionParams(ParamName)
                Else
                    Return Nothing
                End If
            End Get
            Set(ByVal value As Object)
                mIsSet = True
                ' A new name is added before the assignment, so the setter works for both new and
                ' existing keys; each assignment refreshes the timestamp.
                If Not mFunctionParams.ContainsKey(ParamName) Then
                    mFunctionParams.Add(ParamName, Nothing)
                End If
                mFunctionParams(ParamName) = value
                mLastUpdated = Now
            End Set
        End Property

        ''' <summary>
        ''' Vars are compared with the stored values by position. This happens only when their count
        ''' matches both the stored parameter count and mNoParams; otherwise only the age decides.
        ''' </summary>
        Public ReadOnly Property CacheDirty(ByVal ParamArray Vars() As Object) As Boolean
            Get
                Dim FResultAge As Integer
                Dim x As Integer
                ' DateDiff counts minute boundaries crossed. Updated at 10:00:30 and checked at
                ' 10:06:10 gives 6, which exceeds 5 and marks the cache dirty. Checked at 10:05:59
                ' it gives 5, so the cache stays clean.
                FResultAge = DateDiff(DateInterval.Minute, mLastUpdated, Now)
                Dim IsDirty As Boolean = False

                If Vars.Length = mFunctionParams.Count Then
                    If mNoParams = Vars.Length Then
                        For x = 0 To Vars.Length - 1
                            If Not ItemsAreSame(Vars(x), mFunctionParams.Values(x)) Then
                                IsDirty = True
                                Exit For
                            End If
                        Next
                    End If
                End If

                If Not IsDirty Then
                    If FResultAge > 5 Then IsDirty = True
                End If
                Return IsDirty
            End Get
        End Property

    End Class

#End Region

End Class

End Namespace
