' Holds the settings form's control references and default-valued state, and its constructor sets
' up the controls through InitializeSettingsControls.
Namespace WelroDex
Partial Public Class frmSettingsDB
    Inherits System.Windows.Forms.Form

    Public WithEvents chkStoreCredentialsGlobally As System.Windows.Forms.CheckBox
    Public WithEvents cboJobType As System.Windows.Forms.ComboBox
    Public WithEvents chkSplitTimesheetBatches As WelroDex.uctGroupCheck
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents updSplitTimesheetBatches As System.Windows.Forms.NumericUpDown

    Protected msPayFormat As String = ""
    Protected mbAllowJobCosting As Boolean = False
    Protected msSiteNameToUseForAuthThroughAPI As String = ""
    Public mRunningParallel As Boolean = False
    Dim IsInitializing As Boolean = False
    ''' <summary>
    ''' SortedList keeps its string keys in sorted order; Add throws on a duplicate key, while
    ''' assigning through the indexer replaces the value.
    ''' </summary>
    Dim SettingValues As SortedList(Of String, String) = New SortedList(Of String, String)

    ''' <summary>
    ''' The WithEvents control fields stay Nothing until InitializeSettingsControls assigns them.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeSettingsControls()

    End Sub

End Class
End Namespace
