' Collects the extra details needed to finish importing one staff member's transactions: an
' optional fixed-hours figure and a non-zero rate for each listed rate. The constructor chooses
' which inputs show and fills the rate grid. OK validates the inputs, fills retAltRates and
' retFixedHours, clears retCancelled and closes the form. Cancel closes only after the user
' confirms. Callers read the public ret fields after the form closes.
Namespace WelroDex
Public Class frmImportExtraDetail

    Public retFixedHours As Single
    Public retAltRates As New List(Of AltRate)
    ''' <summary>
    ''' Starts True, so any close other than a validated OK leaves it True.
    ''' </summary>
    Public retCancelled As Boolean = True

    ''' <summary>
    ''' Kept from the constructor so OK can look up the group's salary settings.
    ''' </summary>
    Dim _PayGroup As String

    <Serializable()> _
    Public Class AltRate
        Public Name As String
        Public [Alias] As String
        Public Rate As Single

        ''' <summary>
        ''' Marked obsolete as an error, so any call to it fails to compile and the three-argument
        ''' constructor must be used.
        ''' </summary>
        <Obsolete("Please use overloaded constructor", True)> _
        Public Sub New()

        End Sub

        Sub New(ByVal Name As String, ByVal [Alias] As String, ByVal Rate As Single)
            Me.Name = Name
            Me.[Alias] = [Alias]
            Me.Rate = Rate
        End Sub

        Public Function NameOrAlias() As String
            ' In VB a Nothing string also equals "", so Name is returned then too.
            If Me.[Alias] = "" Then
                Return Me.Name
            Else
                Return Me.[Alias]
            End If
        End Function
    End Class

    Public Sub New(ByVal FullStaffName As String, ByVal FullSiteName As String, ByVal FixedHoursRequired As Boolean, ByVal FixedRatesRequired As List(Of AltRate), ByVal PayGroup As String)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        'fortnightly timesheet adjustments
        If GarviDex.FortnightlyTimesheet = False Then
            lblHours.Text = "Fixed Hours"
        End If

        If FixedHoursRequired = False Then
            lblHours.Visible = False
            updHours.Visible = False
        End If
        ' An empty site name drops the "at site" phrase from the instruction.
        If FullSiteName = "" Then
            lblInstruct.Text = "To finalize import of transactions for staffmember " & FullStaffName & ", certain rates appearing require further details"
        Else
            lblInstruct.Text = "To finalize import of transactions for staffmember " & FullStaffName & " at site " & FullSiteName & ", certain rates appearing require further details"
        End If
        If FixedRatesRequired.Count = 0 Then
            Me.grdRates.Visible = False
        Else
            For i As Integer = 0 To FixedRatesRequired.Count - 1
                ' Each row's last value starts at 0, so OK rejects the row until a non-zero rate
                ' is entered in column 1.
                Me.grdRates.usrRows.Add(FixedRatesRequired(i).Name, FixedRatesRequired(i).NameOrAlias, 0)
            Next
        End If
        _PayGroup = PayGroup
    End Sub


    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        'validation:
        If lblHours.Visible AndAlso updHours.Value = 0 Then
            Dim GroupName As String = "STANDARD"
            If GarviDex.FortnightlyTimesheet = False Then
                GroupName = "WEEKLY"
            End If
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please enter a non-Zero hours value " & GroupName & " OR cancel the import of this transaction", _
                MsgBoxStyle.OkOnly, Nothing)

            Me.updHours.Focus()

            Exit Sub
        End If

        ' All validation runs before any ret field is written, so a rejected OK leaves the outputs
        ' unchanged.
        For i As Integer = 0 To Me.grdRates.usrRows.Count - 1
            If Me.grdRates(1, i).Value = 0 Then
                MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Please enter a non-Zero rate for " & Me.grdRates(0, i).Value & " OR cancel the import of this transaction", _
                    MsgBoxStyle.OkOnly, Nothing)

                Me.grdRates.Focus()

                Exit Sub
            End If
        Next

        retAltRates = New List(Of AltRate)
        For i As Integer = 0 To Me.grdRates.usrRows.Count - 1
            ' Alias is left empty, so NameOrAlias on the result returns the name taken from the
            ' row's Tag.
            retAltRates.Add(New AltRate(CStr(Me.grdRates.usrRows(i).Tag), "", CSng(Me.grdRates(1, i).Value)))
        Next

        Dim GroupIndex As Integer
        Dim grp As clGroups.clPayGroup = Groups.At(Now())
        ' A result of -1 means the pay group was not found, and the timesheet rule below then
        ' decides the hours.
        GroupIndex = grp.IndexOfGroup(_PayGroup)
        If GroupIndex <> -1 AndAlso grp.Groups(GroupIndex).UsesWeeklySalary Then
            retFixedHours = updHours.Value
        Else
            If GroupIndex <> -1 AndAlso grp.Groups(GroupIndex).UsesFortnightlySalary Then
                retFixedHours = updHours.Value
            Else
                'if using fortnightly hours multiply by 2 for 2 weeks
                If GarviDex.FortnightlyTimesheet Then
                    retFixedHours = updHours.Value * 2
                Else
                    retFixedHours = updHours.Value
                End If
            End If
        End If

        retCancelled = False
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        ' The default button is No, and on Yes retCancelled stays True.
        If MessageDialogs.MessageBoxCompat.ShowMessage(Me, "Do you want to cancel add of this staff/site/activity combination?", MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo + MsgBoxStyle.Question, Nothing) = DialogResult.Yes Then
            Me.Close()
        Else
            Exit Sub
        End If
    End Sub

    Private Sub DoGo(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub
End Class
End Namespace
