' Sets up an accrual form on top of its base form by moving existing controls onto new-look
' counterparts and configuring the main grid. The constructor passes its arguments to the base,
' builds the designer controls, enables editing and then runs InitForm. InitForm reads
' AllowEditing to decide button visibility and whether every grid column becomes read-only.
Imports WelroDex.clGroups
Namespace WelroDex
Public Class frmNewLookAccrual

    Public AllowEditing As Boolean
#Region "Constructor"

    Public Sub New(ByVal stfUse As ObsaTo.Core.StaffList, ByVal payUse As clGroups.clPayGroup, ByVal StaffCode As String, ByVal SiteName As String, ByVal AccrualName As String, ByVal StartDate As String, ByVal Accrual As clGroups.clAccrual, ByVal AsAtDate As String)
        MyBase.New(stfUse, payUse, StaffCode, SiteName, AccrualName, StartDate, Accrual, AsAtDate)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        AllowEditing = True
        ' AllowEditing is set first because InitForm reads it. Called from here it is always True,
        ' so the read-only branch runs only if InitForm is called again after AllowEditing is
        ' cleared.
        InitForm()

    End Sub

#End Region
#Region "Initiliase form data"

    Public Sub InitForm()
        'controls are then bumped to the OverLay Panel

        Me._grdMain.usrColWidthIsPercentage = False
        Me._grdMain.ResizeColumn(15, 2)

        ' Runs after the width changes above so that ngrMain receives the non-percentage, resized
        ' column settings.
        AppSettings.ControlHelpers.CopyUctGridSettings(Me._grdMain, Me.ngrMain, True)
        AppSettings.ControlHelpers.ReplaceControl(Me.btnCancel, Me.btnNewLookCancel)
        AppSettings.ControlHelpers.ReplaceControl(Me.btnCreate, Me.btnNewLookCreate)
        AppSettings.ControlHelpers.ReplaceControl(Me.btnDelete, Me.btnNewLookDelete)
        AppSettings.ControlHelpers.ReplaceControl(Me.btnOK, Me.btnNewLookDone)
        AppSettings.ControlHelpers.ReplaceControl(Me.dteAccrueAsAt, Me.ndteAccrueAsAt)
        AppSettings.ControlHelpers.ReplaceControl(Me.lblBal, Me.nlblBal)
        AppSettings.ControlHelpers.ReplaceControl(Me.btnPrint, Me.nlbtnprint)

        Me._grdMain.usrColumns(1).ComboList.Populate(
        {"Auto", "Manual", "Total"})

        btnNewLookCreate.Visible = Me.AllowEditing
        btnNewLookDelete.Visible = Me.AllowEditing
        btnNewLookDone.Visible = Me.AllowEditing

        Me.nTBAccrual.Text = Me.Text

        If Not AllowEditing Then
            Dim _aryData As List(Of uctGrid.colInfo) = uctGrid.ConvertToColInfo(Me._grdMain.usrAdvanced)

            Dim i As Integer
            Dim max As Integer = _aryData.Count - 1

            For i = 0 To max
                _aryData(i).ReadOnly = True
            Next
            ' Assigning the converted list back to usrAdvanced is what applies the read-only flags
            ' to the grid.
            _grdMain.usrAdvanced = uctGrid.ConvertFromColInfo(_aryData)
        End If

    End Sub

#End Region
#Region "Helper sub"

    Private Sub nlbtnprint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nlbtnprint.Click

    End Sub

#End Region
End Class
End Namespace
