Imports WelroDex

Namespace DepartmentPrinting
Partial Friend Class PrintOptionsForm
    Inherits System.Windows.Forms.Form

    Public WithEvents radPrintShifts As System.Windows.Forms.RadioButton
    Public WithEvents pnlShow As System.Windows.Forms.Panel
    Public WithEvents radStandard As System.Windows.Forms.RadioButton

    Dim _isAlternateRow As Boolean = False
    Dim _previewDialog As GoodPrintPreviewDialog = New GoodPrintPreviewDialog()
    Dim _selectedDepartments As List(Of String) = New List(Of String)()
    Dim _includeNames As Boolean = False
    Dim _hasHeader As Boolean = True
    Dim _hasPrinted As Boolean = True
    Dim _chkOptionVisible As Boolean = True
    Dim _isLastPage As Boolean = True
    Dim _exportFolder As String = ""
    Dim _exportFileName2 As String = ""
    Dim _exportCompleted As Boolean = True
    Dim _currentDepartment As String = ""
    Dim _departmentsListEnabled As Boolean = True ' print name bar?
    Dim _deptPanelEnabled As Boolean = True ' print award bands?
    Public Event ShiftsChanged As PreviewPrintAction
    Public Event PreviewRequested As PageSetupAction
    Public Event PrintRequested As PrintRequestedHandler

    ''' <summary>
    ''' PrintColours reads and writes _isLastPage, which the full constructor sets from the saved
    ''' roster colour option.
    ''' </summary>
    Public Property PrintColours As Boolean
        Get
            Return _isLastPage
        End Get
        Set(value As Boolean)
            _isLastPage = value
        End Set
    End Property

#Region "overloaded constructors"
    ''' <summary>
    ''' Builds the layout only; fields keep their declared defaults and _printJob stays Nothing.
    ''' </summary>
    Friend Sub New()
        BuildLayout()
    End Sub
    Public Sub New(ByVal _title As String, ByVal _filename As String, ByVal _filter As String, ByVal _data As clPrintData,
                   ByVal _AwardObj As ObsaTo.Core.CustomisedAward,
                   Optional ByVal _allowchangeorientation As Boolean = False,
                   Optional ByVal _allowchangefromtime As Boolean = False,
                   Optional ByVal _dateperiod As String = "",
                   Optional ByVal _data2 As clPrintData = Nothing, Optional ByVal _data3 As clPrintData = Nothing,
                   Optional ByVal _minimised As Boolean = False,
                   Optional ByVal _headertitle As String = "",
                   Optional ByVal _envelopes As Boolean = False,
                   Optional ByVal _namebar As Boolean = False,
                   Optional ByVal _printAwardBands As Boolean = False,
                   Optional ByVal _data4 As clPrintData = Nothing,
                   Optional ByVal _logo As String = "",
                   Optional ByVal _soloShifts As Boolean = False)
        MyBase.New()
        BuildLayout()
        _currentPrintData = _comodMain.Clone(_data) ' printdata
        ' Two clones of the same data: _currentPrintData may be changed while _defaultPrintData
        ' keeps the original.
        _defaultPrintData = _comodMain.Clone(_data) ' clone print data (but it gets changed so we need one copy)
        ' printing all staff then use the second copy for selected staff only roster
        If Not _data2 Is Nothing Then
            ' make second copy (this is for all staff)
            _exportData = _comodMain.Clone(_data2)
        End If
        ' _hasHeader and _hasPrinted record whether the optional third and fourth data sets were
        ' supplied, so each copy is Nothing exactly when its flag is False.
        If Not _data3 Is Nothing Then
            ' make second (and third) copy (this is for pay rates)
            _altPrintData = _comodMain.Clone(_data3)
            _hasHeader = True
        Else
            _hasHeader = False
        End If
        If Not _data4 Is Nothing Then
            _detailPrintData = _comodMain.Clone(_data4)
            _hasPrinted = True
        Else
            _hasPrinted = False
        End If
        If _logo = "" Then
            _currentDepartment = ""
        Else
            _currentDepartment = _logo
        End If
        ' With no date period the option stays hidden and _exportFolder keeps "".
        If Not _dateperiod = "" Then
            _chkOptionVisible = True
            _exportFolder = _dateperiod ' start and end date of period
        Else
            _chkOptionVisible = False
        End If
        If Not _headertitle = "" Then ' printing different title from default
            _exportFileName2 = _headertitle
        End If
        _printJob = New clPrint(_currentPrintData) ' clPrint used to render print version
        ReadLocOpts(Me, "", "")
        _includeNames = _envelopes
        _exportCompleted = _minimised
        _isLastPage = _comodFiles.LocOpts.Roster.PrintRosterColours  ' show roster icons in print preview window
        _departmentsListEnabled = _namebar
        _deptPanelEnabled = _printAwardBands ' printing award bands?
        _customisedAward = _AwardObj ' award defintion
        ' Runs last, after the data has been cloned, because the print engine it creates wraps
        ' _currentPrintData.
        ApplyPrintSettings(_title, _filename, _filter, _allowchangeorientation, _allowchangefromtime, _soloShifts)
    End Sub
#End Region

    Private Sub ApplyPrintSettings(ByVal _title As String, ByVal _filename As String, ByVal _filter As String, ByVal _allowchangeorientation As Boolean, ByVal _allowchangefromtime As Boolean, ByVal _popup As Boolean)
        ' store filename
        _reportTitle = _filename ' filename for file
        ' Keeps the text after the first "*" of the filter, so "Excel files|*.xlsx" gives ".xlsx".
        ' With no "*", IndexOf returns -1 and the whole filter is kept; a Nothing filter throws.
        _exportFileName = CStr(_filter.Substring(_filter.IndexOf("*") + 1)) ' get file extension expected
        ' Replaces the engine made in the constructor, so it always wraps the cloned
        ' _currentPrintData and never the caller's object.
        _printJob = New clPrint(_currentPrintData) ' create print engine
        Me.Text = "Print Preview - " & _title ' set title
        ' The orientation argument is used directly as the landscape setting, so True prints
        ' landscape.
        GetDocument().DefaultPageSettings.Landscape = _allowchangeorientation ' setup page
        GetDocument().DocumentName = _title
        _isLandscape = _allowchangeorientation
        _defaultLandscape = _allowchangeorientation ' allow user to change orientation
        _keepPageBreaks = _allowchangefromtime
        _defaultUseMargins = _allowchangefromtime
        _printAllSettings = _popup ' prompt to ask if award should be read / changed after?
    End Sub

    Private Sub HandleClose(sender As Object, e As EventArgs)
        Close()
    End Sub

End Class
End Namespace
