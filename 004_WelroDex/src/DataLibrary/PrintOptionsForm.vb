' Provides the new-look print options dialog. It reuses the base form's print options and adds its
' own new-look controls. The full constructor builds the base form first, then this form's
' controls, then passes each base panel, button, checkbox and radio button to ReplaceControl with
' its new-look counterpart. A title label is kept in step with the form's Text from both the Shown
' event and TextChanged. Showing or hiding the departments panel also resizes the form.
Namespace DataLibrary
Partial Friend Class PrintOptionsForm
    Inherits DepartmentPrinting.PrintOptionsForm


    ''' <summary>
    ''' Parameterless form: VB calls MyBase.New() implicitly, and neither InitializeComponent nor
    ''' SwapInNewControls runs, so no swap or title handler is set up.
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' The print options of the new look: the base form's options for this print job, with the
    ''' new-look controls put in place of the plain ones.
    ''' </summary>
    Public Sub New(ByVal _title As String, ByVal _filename As String, ByVal _filter As String, ByVal _data As WelroDex.clPrintData,
                   ByVal _AwardObj As ObsaTo.Core.CustomisedAward,
                   Optional ByVal _allowchangeorientation As Boolean = False,
                   Optional ByVal _allowchangefromtime As Boolean = False,
                   Optional ByVal _dateperiod As String = "",
                   Optional ByVal _data2 As WelroDex.clPrintData = Nothing, Optional ByVal _data3 As WelroDex.clPrintData = Nothing,
                   Optional ByVal _minimised As Boolean = False,
                   Optional ByVal _headertitle As String = "",
                   Optional ByVal _envelopes As Boolean = False,
                   Optional ByVal _namebar As Boolean = False,
                   Optional ByVal _printAwardBands As Boolean = False,
                   Optional ByVal _data4 As WelroDex.clPrintData = Nothing,
                   Optional ByVal _logo As String = "",
                   Optional ByVal _soloShifts As Boolean = False)
        ' Every argument goes to the base constructor unchanged and in the same order, so the base
        ' options are built before this form's controls exist.
        MyBase.New(_title, _filename, _filter, _data, _AwardObj, _allowchangeorientation, _allowchangefromtime, _dateperiod,
                   _data2, _data3, _minimised, _headertitle, _envelopes, _namebar, _printAwardBands, _data4, _logo, _soloShifts)
        InitializeComponent()
        SwapInNewControls()
    End Sub


    Public Sub SwapInNewControls()
        ' Each call names the base control first and its new-look counterpart second.
        AppSettings.ControlHelpers.ReplaceControl(pnlColors, nlPnlColors)
        AppSettings.ControlHelpers.ReplaceControl(pnldeptPerPage, nlpnldeptPerPage)
        AppSettings.ControlHelpers.ReplaceControl(pnlDepts, nlpnldepts)
        AppSettings.ControlHelpers.ReplaceControl(pnlFilters, nlPnlFilters)
        AppSettings.ControlHelpers.ReplaceControl(pnlpaygroup, nlPnlPayGroup)
        AppSettings.ControlHelpers.ReplaceControl(pnlprintnames, nlpnlprintnames)
        AppSettings.ControlHelpers.ReplaceControl(pnlShow, nlpnlshow)
        AppSettings.ControlHelpers.ReplaceControl(btnClose, nlbtnClose)
        AppSettings.ControlHelpers.ReplaceControl(btnExport, nlbtnExport)
        AppSettings.ControlHelpers.ReplaceControl(btnPageSetup, nlbtnPageSetup)
        AppSettings.ControlHelpers.ReplaceControl(btnPrint, nlbtnPrint)
        AppSettings.ControlHelpers.ReplaceControl(btnPreview, nlbtnPreview)
        AppSettings.ControlHelpers.ReplaceControl(chkDepartmentPerPage, nlchkDepartmentPerPage)
        AppSettings.ControlHelpers.ReplaceControl(chkDepartmentsList, nlchkDepartmentsList)
        AppSettings.ControlHelpers.ReplaceControl(chkOpt, nlchkOpt)
        AppSettings.ControlHelpers.ReplaceControl(chkOpt2, nlchkOpt2)
        AppSettings.ControlHelpers.ReplaceControl(chkPrintNames, nlchkPrintNames)
        AppSettings.ControlHelpers.ReplaceControl(chkSelectAll, nlchkSelectAll)
        AppSettings.ControlHelpers.ReplaceControl(radPrintHourlyBreakdown, nlradPrintHourlyBreakdown)
        AppSettings.ControlHelpers.ReplaceControl(radPrintShifts, nlradPrintShifts)
        AppSettings.ControlHelpers.ReplaceControl(radStandard, nlradstandard)
        ' Registered only here, so the label follows later Text changes only after the swap has
        ' run.
        AddHandler Me.TextChanged, AddressOf Me.TitleTextChanged
    End Sub

    Public Sub TitleTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        nltitlebar.Text = Me.Text
    End Sub

    ''' <summary>
    ''' Copies Text when the form is first shown, which covers a title set before the TextChanged
    ''' handler was added.
    ''' </summary>
    Private Sub TitleLabelSet(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        nltitlebar.Text = Me.Text
    End Sub

    ''' <summary>
    ''' Replaces the base behaviour without calling it: showing the panel gives a fixed 695 by 510
    ''' size, and hiding it shrinks the form to MinimumSize.
    ''' </summary>
    Public Overrides Sub showDeptsPanel(ByVal Show As Boolean)
        If Show Then
            pnlDepts.Visible = True
            Me.Width = 695
            Me.Height = 510
        Else
            pnlDepts.Visible = False
            Me.Size = Me.MinimumSize
        End If

    End Sub

End Class
End Namespace
