' Handles part of the company database settings form: picking where a payroll system's company
' data lives, sizing the cloud-file drop-down, skinning the form and loading Xero tracking
' categories. Folder-based payroll formats use the folder dialog, while QuickBooks, MYOB and the
' remaining formats use the file dialog. Depending on the format, the chosen path goes into either
' txtCoFile or lblCoFile. WireCloudDropDown must run before AdjustCloudDropDownWidth can fire on
' the cloud combo box.
Namespace WelroDex
Partial Public Class frmSettingsDBCompany
    Inherits Form

    Private Sub BrowseCloudFile(sender As Object, e As EventArgs) Handles btnCoFile.Click
        Dim sFile As String
        ' These formats store company data as a folder, so the folder browser is used instead of a
        ' file picker.
        If _payrollFormat = modEnums.enmPayrollFormat.MYOB_TEXT_FILE OrElse
            _payrollFormat = modEnums.enmPayrollFormat.ROCKFAST OrElse
            _payrollFormat = modEnums.enmPayrollFormat.ATTACHE_BI OrElse
            _payrollFormat = modEnums.enmPayrollFormat.E_PAYDAY_CSV OrElse
            _payrollFormat = modEnums.enmPayrollFormat.PAYTEK OrElse
            _payrollFormat = modEnums.enmPayrollFormat.FLAREHR OrElse
            _payrollFormat = modEnums.enmPayrollFormat.SAPPHIRE_ONE OrElse
            _payrollFormat = modEnums.enmPayrollFormat.ASCENDER OrElse
            _payrollFormat = modEnums.enmPayrollFormat.INFINET_CLOUD OrElse
            _payrollFormat = modEnums.enmPayrollFormat.PAY_PACK OrElse
            _payrollFormat = modEnums.enmPayrollFormat.MYOB_ADVANCED_CSV OrElse
            _payrollFormat = modEnums.enmPayrollFormat.E_PAYROLL_CSV OrElse
            _payrollFormat = modEnums.enmPayrollFormat.NORVOTOR OrElse
            _payrollFormat = modEnums.enmPayrollFormat.CRYSTAL_PAYROLL_CSV OrElse
            _payrollFormat = modEnums.enmPayrollFormat.SMOOTHPAY Then
            If Me.fbdFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Only this subset writes the folder to the editable text box; the other folder
                ' formats show it in the label.
                If _payrollFormat = modEnums.enmPayrollFormat.E_PAYDAY_CSV OrElse
                    _payrollFormat = modEnums.enmPayrollFormat.PAYTEK OrElse
                    _payrollFormat = modEnums.enmPayrollFormat.MYOB_TEXT_FILE OrElse
                    _payrollFormat = modEnums.enmPayrollFormat.FLAREHR OrElse
                    _payrollFormat = modEnums.enmPayrollFormat.SAPPHIRE_ONE OrElse
                    _payrollFormat = modEnums.enmPayrollFormat.ASCENDER OrElse
                    _payrollFormat = modEnums.enmPayrollFormat.E_PAYROLL_CSV Then
                    Me.txtCoFile.Text = Me.fbdFile.SelectedPath
                Else
                    Me.lblCoFile.Text = Me.fbdFile.SelectedPath
                End If
            End If
        ElseIf _payrollFormat = modEnums.enmPayrollFormat.QUICKBOOKS OrElse _payrollFormat = modEnums.enmPayrollFormat.MYOB Then
            If Me.ofdFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Me.txtCoFile.Text = Me.ofdFile.FileName
            End If
        Else
            ' For ATTACHE, a resource suffix is appended to the current path to preselect a file;
            ' other formats start from the label text alone.
            sFile = Me.lblCoFile.Text & IIf(_payrollFormat = modEnums.enmPayrollFormat.ATTACHE, LookupResourceString(394386), "")
            ' Any exception from presetting FileName is swallowed, so the dialog still opens with
            ' no preselected name.
            Try
                Me.ofdFile.FileName = sFile
            Catch ex As Exception
            End Try
            If Me.ofdFile.ShowDialog() = Windows.Forms.DialogResult.OK Then
                If _payrollFormat = modEnums.enmPayrollFormat.ATTACHE Then
                    ' For ATTACHE, the last 13 characters of the chosen file name are cut off
                    ' before storing, so the label keeps only the leading part of the path.
                    Me.lblCoFile.Text = Me.ofdFile.FileName.Substring(0, Me.ofdFile.FileName.Length - 13)
                Else
                    Me.lblCoFile.Text = Me.ofdFile.FileName
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each call adds another DropDown subscription, so the width adjustment runs once per time
    ''' this was called.
    ''' </summary>
    Private Sub WireCloudDropDown(sender As Object, e As EventArgs)
        AddHandler cboCloudFile.DropDown, AddressOf AdjustCloudDropDownWidth
    End Sub

    Private Sub LockFormUpdates(sender As Object, e As EventArgs)
        ' Skinning is skipped at design time so the designer does not resize or restyle the form.
        If Not ColorImaging.UiHelpers.IsRunningInDesigner(Me) Then
            Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
        End If
    End Sub

    Private Sub AdjustCloudDropDownWidth(sender As Object, e As EventArgs)
        Dim senderComboBox As ComboBox = CType(sender, ComboBox)
        Dim width As Integer = senderComboBox.DropDownWidth
        Dim g As Graphics = senderComboBox.CreateGraphics()
        Dim itemFont As Font = senderComboBox.Font
        ' Room for a scroll bar is reserved only when items overflow the list; for example, 10
        ' items with MaxDropDownItems of 8 add SystemInformation.VerticalScrollBarWidth to every
        ' measured width.
        Dim vertScrollBarWidth As Integer = If(senderComboBox.Items.Count > senderComboBox.MaxDropDownItems, SystemInformation.VerticalScrollBarWidth, 0)
        Dim newWidth As Integer
        Dim sItem As String
        Dim textSize As SizeF
        For Each s As Object In CType(sender, ComboBox).Items
            sItem = senderComboBox.GetItemText(s)
            textSize = g.MeasureString(sItem, itemFont)
            newWidth = CInt(textSize.Width) + vertScrollBarWidth
            ' Width starts at the current DropDownWidth and only grows, so the drop-down never
            ' shrinks below its set width.
            If width < newWidth Then
                width = newWidth
            End If
        Next
        g.Dispose()
        senderComboBox.DropDownWidth = width
    End Sub

    Private Sub ValidateXeroCompany(sender As Object, e As EventArgs)
        If _comodMain.UsingXero(IsCloudSession) Then
            ' Categories are loaded only while the tracking box is empty, which stops repeat loads
            ' once it has items.
            If CType(GetTrackingCategoriesBox(Me), ComboBox).Items.Count = 0 Then
                If Me.chkJobNumber(False) Then
                    If DefaultFileName <> "" Then
                        LoadTrackingCategories(_authIdValue)
                    End If
                End If
            End If
        End If
    End Sub

End Class
End Namespace
