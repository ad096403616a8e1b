Namespace WelroDex
<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmNewLookImportAccruals
    Inherits WelroDex.frmImportAccruals

    ''' <summary>
    ''' Holds components whose lifetime is tied to this form; Dispose releases them together.
    ''' </summary>
    Private _components As System.ComponentModel.IContainer
    Friend WithEvents nssMain As ClientControls.ButtonListPanel
    Friend WithEvents nlgrpFileDetails As System.Windows.Forms.GroupBox
    Friend WithEvents nlProgress As WelroDex.NewProgressBar
    Friend WithEvents nlchkShowImportRowsOnly As WelroDex.NewCheckBox
    Friend WithEvents nlgrdStats As WelroDex.NewFlexGrid
    Friend WithEvents nlbtnDefineImportFormat As WelroDex.NewButton
    Private _formLoaded As Boolean
    Private Shared _defaultInstance As frmNewLookImportAccruals

    ''' <summary>
    ''' The import for all sites, or the multi-site import: the base form takes the settings and
    ''' builds its controls, and the new-look ones are swapped in for the payroll format.
    ''' </summary>
    Public Sub New(ByVal RunningParallel As Boolean, ByVal MultiSiteImport As Boolean, ByVal GarvidexSettings As clGarviDexSettings, ByVal Mappings As clGlobalSettings, ByVal myParent As Form)
        MyBase.New(RunningParallel, MultiSiteImport, GarvidexSettings, Mappings, myParent)
        InitializeComponent()
        ApplyPayrollFormat(GarvidexSettings.PayrollFormat)
    End Sub

    ''' <summary>
    ''' The import of one site's accruals, in the new look.
    ''' </summary>
    Public Sub New(ByVal SiteIndex As Integer, ByVal SiteName As String, ByVal RunningParallel As Boolean, ByVal GarvidexSettings As clGarviDexSettings, ByVal Mappings As clGlobalSettings)
        MyBase.New(RunningParallel, GarvidexSettings, Mappings, SiteIndex, SiteName)
        InitializeComponent()
        ApplyPayrollFormat(GarvidexSettings.PayrollFormat)
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Managed components are released only on an explicit Dispose call. When disposing is
            ' False the call comes from the finalizer, where other managed objects may already be
            ' finalized and must not be touched.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            ' This runs in Finally so the base form still releases its handle and controls even
            ' when disposing the container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Friend Shared Sub AddDataColumn(ByVal columns As Object, ByVal name As Object)
        DirectCast(columns, DataColumnCollection).Add(CStr(name))
    End Sub
End Class
End Namespace
