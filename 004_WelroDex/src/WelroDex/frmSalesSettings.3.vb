' Declares part of a settings form: the controls it exposes as protected fields, the lists and
' flag it keeps as its own state, its constructor, and a handler that closes the form. The
' constructor builds the controls, and a Handles clause ties the cancel button's click to that
' handler.
Namespace WelroDex
Partial Public Class frmSalesSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets methods bind to these controls' events through Handles clauses.
    ''' </summary>
    Protected WithEvents pnlchk As System.Windows.Forms.Panel
    Protected WithEvents chkEnableInterface As System.Windows.Forms.CheckBox
    Protected WithEvents pnlButtons As System.Windows.Forms.Panel
    Protected WithEvents btnScanPosUnits As System.Windows.Forms.Button
    Protected WithEvents txtPosUnit As System.Windows.Forms.TextBox
    Protected WithEvents lblForTxtTill As System.Windows.Forms.Label
    Protected WithEvents cmbTills As WelroDex.ucChkcombo
    Protected WithEvents btnClearall As System.Windows.Forms.Button
    Protected WithEvents txtPharmacyCode As System.Windows.Forms.TextBox
    Protected WithEvents lblPharmacyCode As System.Windows.Forms.Label
    Protected WithEvents txtStoreID As System.Windows.Forms.TextBox
    Protected WithEvents lblStoreID As System.Windows.Forms.Label
    Protected WithEvents pnlDoshii As System.Windows.Forms.Panel
    Protected WithEvents lblVenueID As System.Windows.Forms.Label
    Protected WithEvents txtVenueID As System.Windows.Forms.TextBox
    Protected WithEvents lblClientSecret As System.Windows.Forms.Label
    Protected WithEvents txtSecret As System.Windows.Forms.TextBox
    Protected WithEvents lblClientID As System.Windows.Forms.Label
    Protected WithEvents txtClientID As System.Windows.Forms.TextBox

    ''' <summary>
    ''' Field initializers run before the constructor body, so both lists already exist, empty, when
    ''' InitializeComponent runs.
    ''' </summary>
    Private _tillList As List(Of String) = New List(Of String)
    Private _companyFileList As List(Of String) = New List(Of String)
    Private _initializing As Boolean = False

    Public Sub New()
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
    End Sub

    Private Sub HandleFormEvent(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Close runs with no step here that reads or stores the entered values.
        Me.Close()
    End Sub

End Class
End Namespace
