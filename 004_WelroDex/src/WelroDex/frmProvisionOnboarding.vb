' Lets the user pick a superannuation fund and submit company and contact details to provision an
' account through the API. Load reads the API settings and closes the form straight away when a
' key is present and staff onboarding is enabled. Otherwise, Shown downloads a fixed-width fund
' list into SuperFunds, and the filter box redraws the list view from that in-memory list on each
' keystroke. Provision checks the required fields, takes the selected fund's USI from the list
' view, and calls the API.
Imports System.Net
Imports AppSettings
Imports ColorImaging
Imports Helpers2
Imports MessageDialogs

Namespace WelroDex
Public Class frmProvisionOnboarding
    ''' <summary>
    ''' Address of the fund list that UpdateSuperFundList downloads; the name does not describe the
    ''' value.
    ''' </summary>
    Dim TenantCode As String = "http://www.vendor.example/SuperFunds.csv"

    ''' <summary>
    ''' One fund row parsed from the downloaded list; ToString gives the name and USI joined by a
    ''' space.
    ''' </summary>
    Public Class SuperInfo
        Public Property Name As String
        Public Property ABN As String
        Public Property USI As String
        Public Sub New(ByVal Name As String, ByVal ABN As String, ByVal USI As String)
            Me.Name = Name
            Me.ABN = ABN
            Me.USI = USI
        End Sub
        Public Overrides Function ToString() As String
            Return Name & " " & USI
        End Function
    End Class
    ''' <summary>
    ''' Filled once by UpdateSuperFundList and only read after that, so filtering never downloads
    ''' again.
    ''' </summary>
    Private SuperFunds As New List(Of SuperInfo)

    Private Sub frmProvisionOnboarding_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        If UiHelpers.IsRunningInDesigner(Me) Then Exit Sub

        SkinModule.SkinFormAndFitScreen(Me, True)
        cbState.SelectedIndex = 0

        ' Capture mode gets wider columns, in the order name, ABN, USI; btnProvision relies on USI
        ' being sub-item 2.
        If ControlHelpers.CaptureInProgress Then
            lvwSuperFunds.Columns(0).Width = 360
            lvwSuperFunds.Columns(1).Width = 150
            lvwSuperFunds.Columns(2).Width = 150
        Else
            lvwSuperFunds.Columns(0).Width = 250
            lvwSuperFunds.Columns(1).Width = 100
            lvwSuperFunds.Columns(2).Width = 100
        End If

        _comodSerialise.ReadGarviDexSettingsFromAPI(Me, _comodFiles.GarviDex, True, False, False)
        ' With no API key, or with onboarding disabled, the form stays open for manual
        ' provisioning; only when both are set does it show the message and close with OK.
        If _comodFiles.GarviDex.Flare.APIKey = "" Then Exit Sub
        If Not _comodFiles.SiteSettings.StaffOnboardingEnabled Then Exit Sub

        MessageBoxCompat.ShowMessage(Me, Global.StringTable.StringTable.GetMessageText(372220), MsgBoxStyle.OkOnly, Nothing)
        DialogResult = Windows.Forms.DialogResult.OK
        Close()
    End Sub

    ''' <summary>
    ''' Appends to SuperFunds without clearing it, so it is called once, from Shown, after the form
    ''' is visible.
    ''' </summary>
    Private Sub UpdateSuperFundList()
        ' Retrieve the list of super funds
        Dim CSVFile As String = ""
        Try
            Using Response As WebResponse = WebRequest.Create(TenantCode).GetResponse
                Using Reader As New System.IO.StreamReader(Response.GetResponseStream)
                    CSVFile = Reader.ReadToEnd
                End Using
            End Using
        Catch ex As WebException
            ' On a network or read failure the list stays empty and the user can still fill in the
            ' form, but cannot provision without a fund.
            MessageBoxCompat.ShowMessage(Me, ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        Catch ex As System.IO.IOException
            MessageBoxCompat.ShowMessage(Me, ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End Try
        If CSVFile = "" Then Exit Sub

        ' Splitting on both CR and LF with empty entries removed makes CRLF and LF files give the
        ' same lines, but blank lines are dropped before the fixed skip counts below.
        Dim LineSplit() As String = CSVFile.Split(New Char() {ControlChars.Cr, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
        Const cABN As Integer = 0
        ' Column offsets give fields of 12, 201 and 21 characters: ABN 0–11, name 12–212, USI
        ' 213–233.
        Const cName As Integer = 12
        Const cUSI As Integer = 213
        Const cEnd As Integer = 234
        ' Skips the first two and last three non-empty lines; with 10 lines, i runs 2 to 6 for
        ' five funds, and with fewer than 6 lines nothing is added.
        For i As Integer = 2 To LineSplit.Count - 4
            Dim SuperLine As String = LineSplit(i)
            Dim ABN As String = FixedWidthField(SuperLine, cABN, cName - cABN)
            Dim Name As String = FixedWidthField(SuperLine, cName, cUSI - cName)
            Dim USI As String = FixedWidthField(SuperLine, cUSI, cEnd - cUSI)

            SuperFunds.Add(New SuperInfo(Name, ABN, USI))
        Next

        ' Sort super funds by name
        SuperFunds.Sort(Function(x, y) x.Name.CompareTo(y.Name))
        UpdateFilteredSuperFundList("")
    End Sub

    ''' <summary>
    ''' A short line yields partial or empty fields instead of an exception; for a 220-character
    ''' line, USI starts at 213 and takes Min(21, 7) = 7 characters.
    ''' </summary>
    Private Shared Function FixedWidthField(ByVal Line As String, ByVal Start As Integer, ByVal Length As Integer) As String
        If Line Is Nothing OrElse Start >= Line.Length Then Return ""
        Return Line.Substring(Start, Math.Min(Length, Line.Length - Start)).Trim
    End Function

    ''' <summary>
    ''' Rebuilds the whole list view; an empty filter shows every fund, otherwise it keeps any fund
    ''' whose name, ABN or USI contains the filter, ignoring case.
    ''' </summary>
    Private Sub UpdateFilteredSuperFundList(ByVal Filter As String)
        lvwSuperFunds.Items.Clear()
        For i As Integer = 0 To SuperFunds.Count - 1
            If Filter = "" _
            OrElse SuperFunds(i).Name.ToLower.Contains(Filter.ToLower) _
            OrElse SuperFunds(i).ABN.ToLower.Contains(Filter.ToLower) _
            OrElse SuperFunds(i).USI.ToLower.Contains(Filter.ToLower) Then
                Dim LVI As ListViewItem = lvwSuperFunds.Items.Add(SuperFunds(i).Name)
                LVI.SubItems.Add(SuperFunds(i).ABN)
                LVI.SubItems.Add(SuperFunds(i).USI)
            End If
        Next
    End Sub

    Private Sub btnProvision_Click(sender As System.Object, e As System.EventArgs) Handles btnProvision.Click
        Dim ReturnData As String

        ' Initial validation
        If txtFirstName.Text.Trim = "" Then
            MessageBoxCompat.ShowMessage(Me, "please complete all information in red", MsgBoxStyle.OkOnly, Nothing)
            txtFirstName.Focus()
            Exit Sub
        End If
        If txtLastName.Text.Trim = "" Then
            MessageBoxCompat.ShowMessage(Me, "please complete all information in red", MsgBoxStyle.OkOnly, Nothing)
            txtLastName.Focus()
            Exit Sub
        End If
        If txtCompanyName.Text.Trim = "" Then
            MessageBoxCompat.ShowMessage(Me, "please complete all information in red", MsgBoxStyle.OkOnly, Nothing)
            txtCompanyName.Focus()
            Exit Sub
        End If
        If txtPhoneNumber.Text.Trim = "" Then
            MessageBoxCompat.ShowMessage(Me, "please complete all information in red", MsgBoxStyle.OkOnly, Nothing)
            txtPhoneNumber.Focus()
            Exit Sub
        End If
        If txtABN.Text.Trim = "" Then
            MessageBoxCompat.ShowMessage(Me, "please complete all information in red", MsgBoxStyle.OkOnly, Nothing)
            txtABN.Focus()
            Exit Sub
        End If
        If txtAddressLine1.Text.Trim = "" Then
            MessageBoxCompat.ShowMessage(Me, "please complete all information in red", MsgBoxStyle.OkOnly, Nothing)
            txtAddressLine1.Focus()
            Exit Sub
        End If
        If txtCity.Text.Trim = "" Then
            MessageBoxCompat.ShowMessage(Me, "please complete all information in red", MsgBoxStyle.OkOnly, Nothing)
            txtCity.Focus()
            Exit Sub
        End If
        If txtPostcode.Text.Trim = "" Then
            MessageBoxCompat.ShowMessage(Me, "please complete all information in red", MsgBoxStyle.OkOnly, Nothing)
            txtPostcode.Focus()
            Exit Sub
        End If
        If lvwSuperFunds.SelectedItems.Count = 0 Then
            MessageBoxCompat.ShowMessage(Me, "Please select a super fund", MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ReturnData = ""
        ' Sub-item 2 is the USI column added by UpdateFilteredSuperFundList, and only the first
        ' selected item is used.
        Dim USI As String = lvwSuperFunds.SelectedItems(0).SubItems(2).Text

        ' Use the API function ProvisionFlareAccount to provision a Flare account
        If Not BridaToAPIv2_0.ProvisionFlareAccount(UseFlareSandbox _
                                                   , WelroDex.Cloud.Session.modSession.Username _
                                                   , "Administrator" & "." & WelroDex.Cloud.Session.modSession.Username & "@vendor.example" _
                                                   , txtCompanyName.Text _
                                                   , txtFirstName.Text _
                                                   , txtLastName.Text _
                                                   , txtABN.Text _
                                                   , txtAddressLine1.Text _
                                                   , txtAddressLine2.Text _
                                                   , txtCity.Text _
                                                   , cbState.Text _
                                                   , txtPostcode.Text _
                                                   , txtPhoneNumber.Text _
                                                   , USI _
                                                   , ReturnData) Then
            MessageBoxCompat.ShowMessage(Me, ReturnData, MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        MessageBoxCompat.ShowMessage(Me, "You will need to check your Administrator Email and use the instructions to provision your company on Loch Flare." & vbNewLine & "Flare is an extention of Wageloch, for easy payroll management." _
               , MsgBoxStyle.OkOnly, Nothing)
        ' After a successful call the form closes with OK; a failed call returns before this and
        ' leaves the form open for correction.
        Close()
        DialogResult = Windows.Forms.DialogResult.OK
    End Sub

    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        DialogResult = Windows.Forms.DialogResult.Cancel
        Close()
    End Sub

    Private Sub frmProvisionOnboarding_Closing(sender As System.Object, e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Do nothing
    End Sub

    ''' <summary>
    ''' Loading here, not in Load, keeps the download from running when Load has already closed the
    ''' form.
    ''' </summary>
    Private Sub frmProvisionOnboarding_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Update the Super Fund List
        If Not UiHelpers.IsRunningInDesigner(Me) Then
            UpdateSuperFundList()
        End If
    End Sub

    Private Sub txtSuperFundFilter_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtSuperFundFilter.TextChanged
        ' Each keystroke filters the list already held in memory and makes no new request.
        UpdateFilteredSuperFundList(txtSuperFundFilter.Text)
    End Sub
End Class
End Namespace
