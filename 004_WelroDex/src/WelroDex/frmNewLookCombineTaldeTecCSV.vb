Namespace WelroDex
Public Class frmNewLookCombineTaldeTecCSV
    Inherits frmCombineTaldeTecCSV


    'Adding constructor.
    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' Initializes a new instance of the <see cref="frmNewLookCombineTaldeTecCSV" /> class.
    ''' </summary>
    ''' <param name="FolderPath">The folder path.</param>
    Public Sub New(ByVal FolderPath As String)
        ' Chaining to the parameterless constructor runs InitializeComponent first, so the
        ' restyled controls exist before anything else is set.
        Me.New()
        ' Set in the constructor, so the folder is already in place when Load runs DoTransfer and
        ' DoInit.
        Me.FolderPath = FolderPath
    End Sub

    Public Sub DoTransfer()

        'Set variables to be used on the form controls.
        AppSettings.ControlHelpers.ReplaceControl(btnClose, nlbtnClose)
        AppSettings.ControlHelpers.ReplaceControl(btnMerge, nlbtnMerge)
        AppSettings.ControlHelpers.ReplaceControl(lblFolder, nllblFolder)
        AppSettings.ControlHelpers.ReplaceControl(lblNewFile, nllblNewfile)
        AppSettings.ControlHelpers.ReplaceControl(txtResult, nltxtResult)
        ' The classic grid is not replaced; only its settings are copied onto the restyled grid.
        AppSettings.ControlHelpers.CopyFlexGridSettings(grdFiles, nlgrdFiles, True)
        AppSettings.ControlHelpers.ReplaceControl(chkShowallFiles, nlchkShowAllfiles)

    End Sub

    Private Sub frmNewLookCombineTaldeTecCSV_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        DoTransfer()
        DoInit()

    End Sub
 
End Class
End Namespace
