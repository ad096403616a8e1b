' Code for the onboarding configuration form: it declares the form's control fields, builds a
' storage path under the group path, offers super fund product names as combo-box autocomplete,
' and fills a suggested fund URL when the combo text names a loaded fund. LoadSuperFunds must run
' before the selection handler, which searches the _superFundList it stores.
Namespace WelroDex
Partial Public Class frmOnboardingConfig
    Inherits System.Windows.Forms.Form

    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents txtcustomInputMaxLength As System.Windows.Forms.TextBox
    Public WithEvents pnlOptionList As System.Windows.Forms.Panel
    Public WithEvents txtUserPromptOptionList As System.Windows.Forms.TextBox
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Public WithEvents pnlAttachments As System.Windows.Forms.Panel
    Public WithEvents btnAddAttachment As System.Windows.Forms.Button
    Public WithEvents Label29 As System.Windows.Forms.Label
    Public WithEvents Panel5 As System.Windows.Forms.Panel
    Public WithEvents btnSave As System.Windows.Forms.Button
    Public WithEvents chkContact2 As uctGroupCheck
    Public WithEvents chkContact1 As uctGroupCheck
    Public WithEvents _chk_collectNOK As uctGroupCheck
    Public WithEvents scCustomQuestions As System.Windows.Forms.SplitContainer
    Public WithEvents pnlpromptbuttons As System.Windows.Forms.Panel
    Public WithEvents btnNewSection As System.Windows.Forms.Button
    Public WithEvents numUD As System.Windows.Forms.NumericUpDown
    Public WithEvents lblColCnt As System.Windows.Forms.Label
    Public WithEvents chkSectionEnabled As System.Windows.Forms.CheckBox
    Public WithEvents btnDeleteSection As System.Windows.Forms.Button
    Public WithEvents chkSendPayrollOnoboardedInformation As System.Windows.Forms.CheckBox


    ''' <summary>
    ''' Puts the group path between fixed segments and adds a trailing slash, so a group path of A
    ''' gives Forms/Onboarding/A/.
    ''' </summary>
    Public Function VirtualPathForStorage() As String
        Return "Forms/Onboarding/" & VirtualGroupPath & "/"
    End Function

    ''' <summary>
    ''' Reconfigures the timer instead of doing work on the tick: it stops the timer, sets a 100 ms
    ''' interval and attaches InitFields as another Tick handler, so InitFields runs only on ticks
    ''' after the timer is enabled again.
    ''' </summary>
    Private Sub OnDelayTimerTick(sender As Object, e As EventArgs)
        _refreshTimer.Interval = 100
        _refreshTimer.Enabled = False
        AddHandler _refreshTimer.Tick, AddressOf InitFields
    End Sub

    Public Sub LoadSuperFunds()
        Dim collection As AutoCompleteStringCollection = New AutoCompleteStringCollection()
        _superFundList = SuperFundLoaders.SuperFundLoader.GetSuperFunds()
        For index As Integer = 0 To _superFundList.Count - 1
            ' A product name shared by several funds is added once, so each suggestion appears a
            ' single time.
            If Not collection.Contains(_superFundList(index).ProductName) Then collection.Add(_superFundList(index).ProductName)
        Next
        Me.cmbSuperFunds.DropDownStyle = ComboBoxStyle.DropDown
        Me.cmbSuperFunds.AutoCompleteMode = AutoCompleteMode.SuggestAppend
        Me.cmbSuperFunds.AutoCompleteSource = AutoCompleteSource.CustomSource
        Me.cmbSuperFunds.AutoCompleteCustomSource = collection
    End Sub

    Public Sub cmbSuperFunds_SelectionIndexChanged(Sender As Object, e As EventArgs)
        Try
            ' Takes the first fund whose ProductName exactly and case-sensitively equals the combo
            ' text.
            Dim fnd As Staff_OnBoarding.clSuperFundInfo = _superFundList.Find(Function(f) f.ProductName = cmbSuperFunds.Text)

            If fnd IsNot Nothing Then
                Dim url As String = fnd.URL
                If url.ToLower().StartsWith("http://") Then url = url.Substring(7)
                While Not url.ToLower().Contains("https://")
                    url = "https://" & url
                End While
                txtSuggestedSuperFundURL.Text = url.Trim().Replace("""", "")
            End If
        Catch ex As Exception
            ' Any failure, such as a fund with no URL, clears the suggestion rather than leaving a
            ' stale one.
            txtSuggestedSuperFundURL.Text = ""
        End Try
    End Sub
End Class
End Namespace
