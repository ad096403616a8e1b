Imports WelroDex.Xero.modXero

Namespace WelroDex
Partial Public Class frmSettingsDBCompany
    Inherits System.Windows.Forms.Form

    Public WithEvents lblStore As System.Windows.Forms.Label
    Public WithEvents btnCoFile As System.Windows.Forms.Button
    Public WithEvents lblCoFile As System.Windows.Forms.Label
    Public WithEvents chkJobNumber As WelroDex.uctGroupCheck
    Public WithEvents ofdFile As System.Windows.Forms.OpenFileDialog
    Public WithEvents btnOK As System.Windows.Forms.Button
    Public WithEvents pnlFileLocation As System.Windows.Forms.Panel

    Dim UseCloudFile As Boolean = False

    Dim _payCategories As New List(Of clsPayCat)

    Dim _companyUrlValue As String = ""
    Dim _authIdValue As String = ""
    Dim DefaultFileName As String = ""
    Dim _fileNameValue As String = ""

    ''' <summary>
    ''' Values the caller reads once the dialog closes; they stay empty unless set.
    ''' </summary>
    Public retCompanyURL As String = ""
    Public retAuthID As String = ""
    Public retAuthSecret As String = ""
    ''' <summary>
    ''' Starts True, so the dialog reports itself as cancelled unless this is explicitly set to
    ''' False.
    ''' </summary>
    Public retCancelled As Boolean = True

    Dim IsCloudSession As Boolean = False

    Dim _jobNumberValue As String = "Xero"
    ''' <summary>Caption of the authorise button while a Xero file is linked; clicking it unlinks.</summary>
    Dim _xeroUnlinkText As String = "Unlink Xero"
    Dim reckonLinkLabel As String = "Reckon"

    ''' <summary>
    ''' For the new-look form built on this one, which sets the fields itself.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' InitializeComponent must run first so the controls exist before Initialise runs. Initialise
    ''' is skipped inside the designer, so the form can be opened there without the runtime
    ''' arguments.
    ''' </summary>
    Public Sub New(ByVal RunningParallel As Boolean, ByVal PayrollFormat As modEnums.enmPayrollFormat, ByVal Mappings As clGlobalSettings.MyobSettings, ByVal Store As String, ByVal FileName As String, ByVal JobNumber As String, ByVal URL As String, ByVal authStoreID As String, ByVal authSecret As String, ByVal ReckonLinkedText As String, ByVal MYOBCloudDBList As List(Of WelroDex.MYOB._CompanyFileList.Item), ByVal UsingServerEdition As Boolean, ByVal SiteName As String)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then Initialise(RunningParallel, PayrollFormat, Mappings, Store, FileName, JobNumber, URL, authStoreID, authSecret, ReckonLinkedText, MYOBCloudDBList, UsingServerEdition, SiteName)

    End Sub

End Class
End Namespace
