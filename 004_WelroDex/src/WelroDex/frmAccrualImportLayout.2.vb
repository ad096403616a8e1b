' Sets up part of a Windows form for laying out an accrual import. The constructor copies its
' arguments into the form's members before the designer builds the controls. When the form is
' first shown, the saved profile is loaded, the import layout is built, and the form is skinned
' and fitted to the screen. The declared controls and fields are shared with the other parts of
' this partial class.
Namespace WelroDex
Partial Public Class frmAccrualImportLayout
    Inherits System.Windows.Forms.Form

    Friend WithEvents tc As System.Windows.Forms.TabControl
    Friend WithEvents tpFieldSelection As System.Windows.Forms.TabPage
    Friend WithEvents tpfselect As System.Windows.Forms.TabPage
    Friend WithEvents pnlBut As System.Windows.Forms.Panel
    Friend WithEvents btnBrowse As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtFileName As System.Windows.Forms.TextBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents fpKeyfields As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents fGreFileView As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnReview As System.Windows.Forms.Button
    Friend WithEvents btnclose As System.Windows.Forms.Button
    Friend WithEvents butok As System.Windows.Forms.Button
    Friend WithEvents gblayout As System.Windows.Forms.GroupBox
    Friend WithEvents rdDataDown As System.Windows.Forms.RadioButton
    Friend WithEvents rdSdownAcrrualAcross As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' The constructor always overwrites this False default with its argument.
    ''' </summary>
    Public RunningParallel As Boolean = False
    Dim FieldComboBoxes As List(Of ComboBox) = New List(Of ComboBox)
    Dim IsInitializing As Boolean = False
    Dim ThirdLayoutMapping As New ColumnMappingSet
    Dim LoadStep As Integer = 250

    ''' <summary>
    ''' The RunningParallel parameter shadows the public field of the same name, so the field must
    ''' be set through Me. All arguments are stored before InitializeComponent runs.
    ''' </summary>
    Sub New(ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings, PayGroupBatch As String, ByVal AccrualCodeList As List(Of String))
        Me.PayGroupBatch = PayGroupBatch
        SiteCode = SiteCode
        Me.AccrualCodeList = AccrualCodeList
        Me.RunningParallel = RunningParallel
        Me.ForPayrollFormat = PayrollFormat
        Me.Mappings = Mappings
        ' This call is required by the designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Shown is raised only the first time the form is displayed, so this runs once, after the
    ''' constructor's assignments and InitializeComponent.
    ''' </summary>
    Private Sub OnFormShown(sender As Object, e As EventArgs) Handles Me.Shown
        LoadSelectedProfile()
        BuildImportLayout()
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub
End Class
End Namespace
