' Imports accrual balances from a spreadsheet, delimited text or XML file into a grid, then
' prepares the rows and loads accrual values, grouped under string keys, into AccrualInfo. The
' constructor stores its arguments, builds the collections and ImportState, and then runs the
' whole import in order: a readability check, a grid load with per-cell string cleanup, and the
' processing step. Each step reports failure only by returning False, and a failed step stops the
' steps after it. GetRowAsString joins a range of cells from any grid into one string.
Imports WelroDex.modEnums

Namespace WelroDex
Partial Public Class clsGenericAccrImport

#Region "Required Calls"

    Friend GarviDexSettings As clGarviDexSettings

#End Region

#Region "Declarations"

    Public Const PcodeText As String = "Payroll Code"
    Public Const FirstNameText As String = "Firstname"
    Public Const SurNameText As String = "Surname"
    Public Const SurnameFirstNameText As String = "Surname, Firstname"
    Public Const FirstNameSurnameText As String = "Firstname Surname"
    Public Const PcodeSurnameFirstNameText As String = "PayrollCode Surname, Firstname"
    Public Const DOBText As String = "Date of Birth"

    Private _textSanitizer As Utils
    Private _fileExportDate As DateTime
    ''' <summary>
    ''' Each string key holds a list of accrual entries, and SortedList keeps the keys in sorted
    ''' order.
    ''' </summary>
    Public AccrualInfo As SortedList(Of String, List(Of clsGenericAccrualInfo))
    Private _filePath As String
    Private _formatType As eFormatType
    Private _formatName As String
    Private _payrollFormat As enmPayrollFormat
    Public DataContainer As C1.Win.C1FlexGrid.C1FlexGrid
    Public Finalgrid As C1.Win.C1FlexGrid.C1FlexGrid
    Public StaffList As clStaff
    Public SiteCodeForImport As String
    Public PayGroupBatchCode As String
    Public EffectiveFromDate As DateTime
    Public mGlobalSettings As clGlobalSettings
    Public fileMapping As clsFileMapping
    Private _accrualRowIndex As SortedList(Of String, Integer)
    Private _supportedFormats As List(Of enmPayrollFormat)
    Public ErrorList As List(Of String)
    Private _importState As ImportState
    Private Shared _flexGrid As C1.Win.C1FlexGrid.C1FlexGrid = Nothing

#End Region

    ''' <summary>
    ''' An import of the given file: its format (FormatName tells a text file's delimiter), the
    ''' payroll, the staff to match, the column mapping, the date the balances take effect, the pay
    ''' group batch and the site imported for.
    ''' </summary>
    Public Sub New(ByVal FormatType As eFormatType, ByVal FilePath As String, ByVal FormatName As String, ByVal PayrollFormat As enmPayrollFormat, ByVal Staff As clStaff, ByVal Mapping As clsFileMapping, ByVal EffectiveFrom As DateTime, ByVal PayGroupBatch As String, ByVal SiteCode As String, ByVal GlobalSettings As clGlobalSettings)
        _formatType = FormatType
        _filePath = FilePath
        _formatName = FormatName
        _payrollFormat = PayrollFormat
        StaffList = Staff
        fileMapping = Mapping
        EffectiveFromDate = EffectiveFrom
        PayGroupBatchCode = PayGroupBatch
        SiteCodeForImport = SiteCode
        mGlobalSettings = GlobalSettings
        ' This must be set before ImportState is built on the next lines, because ImportState
        ' receives it.
        GarviDexSettings = _comodFiles.GarviDex
        _textSanitizer = New Utils
        _accrualRowIndex = New SortedList(Of String, Integer)
        AccrualInfo = New SortedList(Of String, List(Of clsGenericAccrualInfo))
        ErrorList = New List(Of String)
        DataContainer = New C1.Win.C1FlexGrid.C1FlexGrid
        _importState = New ImportState(Staff, GarviDexSettings)
        ' The import runs as it is made: its callers read ErrorList and AccrualInfo straight after.
        If TryOpenFile() AndAlso TryLoadGrid() Then
            ' The Boolean returned by TryProcessImport is discarded, so a failed processing step
            ' is not reported by the constructor.
            TryProcessImport()
        End If
    End Sub

#Region "Properites"

    Public Property FileExportDate As DateTime
        Get
            Return _fileExportDate
        End Get
        Set(value As DateTime)
            _fileExportDate = value
        End Set
    End Property

#End Region

#Region "Methods"
    ''' <summary>
    ''' Class initialise
    ''' </summary>
    ''' <remarks>Add here any default module/Vars that are found in property declaration</remarks>
    Public Sub initVars()
        ' AccrualInfo gets a fresh list before ClearAccrualList runs, so any code still holding
        ' the old AccrualInfo keeps its old entries.
        _accrualRowIndex.Clear()
        AccrualInfo = New SortedList(Of String, List(Of clsGenericAccrualInfo))
        ClearAccrualList(AccrualInfo)

    End Sub


    Private Function TryOpenFile() As Boolean
        Try
            ' FileOpen and FileClose only prove that the path can be opened for reading, and
            ' nothing is read. Any exception returns False, which makes the constructor skip the
            ' grid load and processing.
            Dim fileNo = FreeFile()

            FileOpen(fileNo, _filePath, OpenMode.Input, OpenAccess.Read)
            FileClose(fileNo)
        Catch ex As Exception
            Return False
        End Try
        Return True

    End Function

    Private Function TryLoadGrid() As Boolean
        Try
            Dim efilet = _formatType
            Select Case efilet
                Case eFormatType.XLFile
                    DataContainer.LoadGrid(_filePath, C1.Win.C1FlexGrid.FileFormatEnum.Excel)
                Case eFormatType.DelimitedFile
                    ' A delimited file's format is chosen by comparing FormatName to two looked-up
                    ' texts. The first match loads the file as tab-delimited and the second as
                    ' comma-delimited, and any other name falls through to TextCustom.
                    If _formatName = StringTable.StringTable.GetMessageText(12144) Then
                        DataContainer.LoadGrid(_filePath, C1.Win.C1FlexGrid.FileFormatEnum.TextTab)
                    ElseIf _formatName = LookupString(21468) Then
                        DataContainer.LoadGrid(_filePath, C1.Win.C1FlexGrid.FileFormatEnum.TextComma)
                    Else
                        DataContainer.LoadGrid(_filePath, C1.Win.C1FlexGrid.FileFormatEnum.TextCustom)
                    End If

                Case eFormatType.XMLFile
                    ' An XML file replaces DataContainer with the grid built from that file, so
                    ' the instance made in the constructor is dropped.
                    DataContainer = CType(GetGridFromXmlFile(_filePath), C1.Win.C1FlexGrid.C1FlexGrid)
            End Select
            With DataContainer
                ' Every cell is visited, but only cells holding a String are rewritten. Nothing
                ' and non-string cells keep their values.
                For R As Integer = 0 To .Rows.Count - 1
                    For j As Integer = 0 To .Cols.Count - 1
                        If DataContainer(R, j) IsNot Nothing AndAlso TypeOf DataContainer(R, j) Is String Then
                            ' Each of the three tests applies a chain of late-bound CallByName
                            ' calls to the cell, with a different looked-up argument each time. A
                            ' test passes only when its chained result equals "" and its second
                            ' call is also true, and a cell that passes any test becomes "".
                            If CallByName(CallByName(CallByName(DataContainer(R, j), LookupString(25192), CallType.Get),
                                                     StringTable.StringTable.GetMessageText(25204), CallType.Get, LookupString(25222), ""),
                                          LookupString(25192), CallType.Get) = "" AndAlso
                               CallByName(CallByName(DataContainer(R, j), StringTable.StringTable.GetMessageText(25192), CallType.Get),
                                          StringTable.StringTable.GetMessageText(25228), CallType.Get, StringTable.StringTable.GetMessageText(25222)) Then
                                DataContainer(R, j) = ""
                            ElseIf CallByName(CallByName(CallByName(DataContainer(R, j), LookupString(25192), CallType.Get),
                                                         LookupString(25204), CallType.Get, LookupString(23088), ""),
                                              LookupString(25192), CallType.Get) = "" AndAlso
                                   CallByName(CallByName(DataContainer(R, j), LookupString(25192), CallType.Get),
                                              StringTable.StringTable.GetMessageText(25228), CallType.Get, LookupString(23088)) Then
                                DataContainer(R, j) = ""
                            ElseIf CallByName(CallByName(CallByName(DataContainer(R, j), LookupString(25192), CallType.Get),
                                                         StringTable.StringTable.GetMessageText(25204), CallType.Get, LookupString(25248), ""),
                                              LookupString(25192), CallType.Get) = "" AndAlso
                                   CallByName(CallByName(DataContainer(R, j), LookupString(25192), CallType.Get),
                                              LookupString(25228), CallType.Get, LookupString(25248)) Then
                                DataContainer(R, j) = ""
                            Else
                                ' A string cell that passes none of the tests is replaced by the
                                ' result of one late-bound member read on it.
                                DataContainer(R, j) = CallByName(DataContainer(R, j), LookupString(25192), CallType.Get)
                            End If
                        End If
                    Next
                Next
            End With

        Catch ex As Exception
            ' An exception from the load or from any CallByName call stops the cleanup partway,
            ' leaving the earlier cells already rewritten. The constructor then skips processing.
            Return False
        End Try

        Return True
    End Function

    Private Function TryProcessImport() As Boolean
        Try
            Dim r2 = _payrollFormat
            ' Both branches run PrepFile and then LoadAccrualValues, in that order.
            Select Case r2
                Case enmPayrollFormat.WAGELINK
                    PrepFile()
                    LoadAccrualValues()
                Case Else
                    PrepFile()
                    LoadAccrualValues()
            End Select
        Catch ex As Exception
            ' Any exception from either step returns False, and whatever those steps already
            ' stored stays in place.
            Return False
        End Try

        Return True
    End Function


    ''' <summary>
    ''' Cells from FromC to ToC are joined with no separator, and Nothing counts as empty. A
    ''' negative row, or FromC greater than ToC, gives an empty string. For example, cells "12",
    ''' Nothing and "7" followed by a tab give "127", because only tabs at the end are trimmed.
    ''' </summary>
    Public Function GetRowAsString(Grd As C1.Win.C1FlexGrid.C1FlexGrid,
                                   R As Integer,
                                   FromC As Integer,
                                   ToC As Integer) As String
        Dim val As String = ""
        If R >= 0 Then
            For X As Integer = FromC To ToC
                Dim cellVal As String = ""
                If Grd(R, X) Is Nothing Then
                    cellVal = ""
                Else
                    cellVal = Grd(R, X).ToString
                End If
                val &= cellVal
            Next
        End If
        Return val.TrimEnd(vbTab)
    End Function

#End Region

End Class
End Namespace
