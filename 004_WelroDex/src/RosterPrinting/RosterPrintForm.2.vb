' Declares part of a Windows Forms form for printing rosters: its controls, its working state,
' three events and its constructor. The constructor builds the controls through
' InitializeComponent first. It then returns early when the form is being hosted by the designer.
' Otherwise it hands every argument to InitializeForm, which does the runtime setup. The fields
' below are shared by the form's other methods.
Namespace RosterPrinting
Partial Friend Class RosterPrintForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets methods of this class bind to these controls' events through Handles
    ''' clauses, and Public exposes the controls to code outside the form.
    ''' </summary>
    Public WithEvents radManagement As System.Windows.Forms.RadioButton
    Public WithEvents pnlPays As System.Windows.Forms.Panel
    Public WithEvents radShowTimes As System.Windows.Forms.RadioButton
    Public WithEvents radShowHours As System.Windows.Forms.RadioButton
    Public WithEvents pnldepts As System.Windows.Forms.Panel
    Public WithEvents pnlFilters As System.Windows.Forms.Panel
    Public WithEvents pnlstandard As System.Windows.Forms.Panel
    Public WithEvents pnlmanagement As System.Windows.Forms.Panel
    Public WithEvents pnlcompact As System.Windows.Forms.Panel
    Public WithEvents pnlhidenames As System.Windows.Forms.Panel
    Public WithEvents pnlsepdepts As System.Windows.Forms.Panel
    Public WithEvents pnlcolors As System.Windows.Forms.Panel
    Public WithEvents btnPrintByEmployee As System.Windows.Forms.Button

    Dim _isBusy As Boolean = False
    ''' <summary>
    ''' Starts as an empty list rather than Nothing, so code can add or count bitmaps without a null
    ''' check.
    ''' </summary>
    Dim _pageImages As List(Of Drawing.Bitmap) = New List(Of Drawing.Bitmap)
    Dim DeptNames As List(Of String) = New List(Of String)
    Dim EmployeeNames As List(Of String) = New List(Of String)
    Dim SelectedDepts As List(Of String) = New List(Of String)
    Dim IsDirty As Boolean = False
    Dim _selectedDepartments As List(Of String) = New List(Of String)
    Public ShowAllDepartments As Boolean = False
    Dim IsLoaded As Boolean = False
    Dim IsRefreshing As Boolean = False
    Dim IsCancelled As Boolean = False
    Dim HeaderText As String = ""
    Dim FooterText As String = ""
    Dim IsLandscape2 As Boolean = False

    ''' <summary>
    ''' Starts as NORMAL_ROSTER, the same default the constructor uses for intRosterType.
    ''' </summary>
    Dim _rosterType As WelroDex.modEnums.enumRosterType = WelroDex.modEnums.enumRosterType.NORMAL_ROSTER
    ''' <summary>
    ''' Field initializers run before the constructor body, so each form instance already owns its
    ''' own preview dialog when InitializeForm runs.
    ''' </summary>
    Dim _previewDialog As WelroDex.GoodPrintPreviewDialog = New WelroDex.GoodPrintPreviewDialog

    ''' <summary>
    ''' ExportHandler, PageChangedHandler and PrintRequestHandler set the signature that each
    ''' subscriber's handler must match.
    ''' </summary>
    Public Event ImportantChange As ExportHandler
    Public Event AttChange As PageChangedHandler
    Public Event ReportingColorsChange As PrintRequestHandler

    Public IsMultiPage As Boolean = False

#Region "New Code"

    ''' <summary>
    ''' Every argument after datReport is Optional, so a caller can pass just the department,
    ''' period, year and print data and accept the defaults for the rest.
    ''' </summary>
    Public Sub New(ByVal strDeptString As String, ByVal strDeptCodel As String, ByVal strPeriodString As String, _
                   ByVal strPayPeriod As String, ByVal strYear As String, ByVal datReport As WelroDex.clPrintData, _
                   Optional ByVal ShowPays As Boolean = False, Optional ByVal ShowComp As Boolean = False, _
                   Optional ByVal datCompReport As WelroDex.clPrintData = Nothing, Optional ByVal datLastYearReport As WelroDex.clPrintData = Nothing, _
                   Optional ByVal strDoubleClickDept As String = "", Optional ByVal objMyParent As Form = Nothing, _
                   Optional ByVal blnToggleNames As Boolean = False, Optional ByVal blnHideMgtToggle As Boolean = False, Optional ByVal strToggleNamesText As String = "", _
                   Optional ByVal blnShowTimeColumn As Boolean = True, _
                   Optional ByVal blnShowGross As Boolean = True, Optional ByVal blnShowAccountNumber As Boolean = False, _
                   Optional ByVal blnSingleGrossColumn As Boolean = False, Optional ByVal lstDepts As List(Of String) = Nothing, _
                   Optional ByVal blnSkipOts As Boolean = False, Optional ByVal strPrimeRate As String = "", _
                   Optional ByVal strOtString As String = "", Optional ByVal blnIsDeptReport As Boolean = False, _
                   Optional ByVal intRosterType As WelroDex.modEnums.enumRosterType = WelroDex.modEnums.enumRosterType.NORMAL_ROSTER)

        'Call the initialization code.
        InitializeComponent()

        ' The designer constructs the form to draw it, so stopping here keeps runtime setup and
        ' data handling out of design time.
        If ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

        ' This call must come after InitializeComponent, because the setup needs the controls to
        ' already exist, and the arguments are passed in the same order the constructor declares
        ' them.
        InitializeForm(strDeptString, strDeptCodel, strPeriodString, strPayPeriod, strYear, datReport, ShowPays, ShowComp, datCompReport, datLastYearReport, _
                strDoubleClickDept, objMyParent, blnToggleNames, blnHideMgtToggle, strToggleNamesText, blnShowTimeColumn, blnShowGross, blnShowAccountNumber, blnSingleGrossColumn, _
                lstDepts, blnSkipOts, strPrimeRate, strOtString, blnIsDeptReport, intRosterType)
    End Sub
#End Region

End Class
End Namespace
