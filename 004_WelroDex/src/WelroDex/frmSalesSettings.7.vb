' Scans a point-of-sale database for till names and company files that are not yet mapped and
' lists them in the form's drop-downs. ScanForPosUnitsBluezone queries recent sales into the
' shared _tillList and _companyFileList fields. It then drops units already present in the
' department mapping and hands off to LoadScannedItems, which filters again and fills cmbTills.
' btnScan_Click first copies the form's sales type and server name into the global settings,
' because the scan reads them from there.
Imports AppSettings
Imports System.Data.SqlClient

Namespace WelroDex
Partial Public Class frmSalesSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The lists are not emptied first, so repeated scans add to earlier results, and the Contains
    ''' checks keep each name to one entry. Any connection or query failure shows a message and
    ''' returns without touching the controls.
    ''' </summary>
    Private Sub ScanForPosUnitsBluezone()

        Dim con As SqlConnection = New SqlConnection
        Dim ut As Utils = New Utils
        Dim UserName As String = ""
        Dim Password As String = ""
        Dim ServerName As String = ""

        With _comodFiles.GlobalSettings
            UserName = .POSInterfaceSettings.Credentials.Username
            Password = .POSInterfaceSettings.Credentials.Password
            ServerName = .POSInterfaceSettings.ServerName
        End With

        ' The connection uses the stored POS credentials and server name, so the server typed into
        ' the form only counts after btnScan_Click has saved it.
        con = ut.MakeSqlClientCon(ServerName, UserName, Password, "", StringTable.StringTable.GetMessageText(189908), "", "")

        If con Is Nothing Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Nothing, StringTable.StringTable.GetMessageText(208540) & ServerName, MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End If

        ' The connection is opened only if it is not already open.
        If con.State <> ConnectionState.Open Then
            Try
                con.Open()
            Catch ex As Exception
                MessageDialogs.MessageBoxCompat.ShowMessage(Nothing, StringTable.StringTable.GetMessageText(208540) & ex.Message, MsgBoxStyle.OkOnly, Nothing)
                Exit Sub
            End Try
        End If

        ' The search window runs from 120 days before now to the same time tomorrow, and both ends
        ' are formatted with a string-table format.
        Dim SearchDate As DateTime = Now
        SearchDate = SearchDate.AddDays(-120)
        Dim FromDate As String = SearchDate.ToString(StringTable.StringTable.GetMessageText(17108))
        SearchDate = Now
        SearchDate = SearchDate.AddDays(1)
        Dim ToDate As String = SearchDate.ToString(StringTable.StringTable.GetMessageText(17108))

        Dim Sql As String = StringTable.StringTable.GetMessageText(383964) & FromDate & StringTable.StringTable.GetMessageText(154860) & ToDate & StringTable.StringTable.GetMessageText(32296)

        ' This first run of the query only tests it, so a failure is reported before any list
        ' changes. The result is discarded and the query runs again below.
        Try
            Dim TestTable As DataTable = ut.GetDataSet(Nothing, Sql, con, False).Tables(0)
        Catch ex As Exception
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, ex.Message, MsgBoxStyle.OkOnly, Nothing)
            Exit Sub
        End Try

        Dim SalesTable As DataTable = ut.GetDataSet(Nothing, Sql, con, False).Tables(0)
        Dim TillName As String
        Dim CompanyFile As String

        For Each row As Object In SalesTable.Rows

            TillName = CStr(ut.DBValue(row(StringTable.StringTable.GetMessageText(191128))))
            CompanyFile = ""

            ' The company-file column is optional, and when it is absent every row gives a blank
            ' company file.
            If SalesTable.Columns.IndexOf(StringTable.StringTable.GetMessageText(208754)) >= 0 Then
                CompanyFile = CStr(ut.DBValue(row(StringTable.StringTable.GetMessageText(208754))))
            End If

            If Not _tillList.Contains(TillName) Then
                _tillList.Add(TillName)
            End If

            If Not _companyFileList.Contains(CompanyFile) Then
                ' Blank company files are never added, but a blank till name is.
                If CompanyFile <> "" Then
                    _companyFileList.Add(CompanyFile)
                End If
            End If

        Next

        ' When nothing was found, the till drop-down and its label are hidden and the manual text
        ' box and its label slide left into their place.
        If _tillList.Count = 0 AndAlso _companyFileList.Count = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(384024), MsgBoxStyle.OkOnly, Nothing)
            cmbTills.Visible = False
            lblforCmb.Visible = False
            txtPosUnit.Left = cmbTills.Left
            lblForTxtTill.Left = txtPosUnit.Left
            Exit Sub
        End If

        Dim PosUnitDept As POSSalesSettings.clDeptCCPosUnitMapping
        Dim TillUnit As String
        Dim TillUnitText As String
        Dim FileUnit As String
        Dim FileUnitText As String

        PosUnitDept = _comodFiles.GlobalSettings.POSInterfaceSettings.PosUnitDepartmentMapping

        ' The loop runs backwards so RemoveAt does not shift entries that are still to be checked.
        ' For example, with tills A, B and C where B is mapped, k=1 removes B and k=0 still finds
        ' A.
        For k As Integer = _tillList.Count - 1 To 0 Step -1
            TillUnit = _tillList(k)
            TillUnitText = ""
            If PosUnitDept.PosUnitExists(TillUnit, TillUnitText) Then
                _tillList.RemoveAt(k)
            End If
        Next

        For j As Integer = _companyFileList.Count - 1 To 0 Step -1
            FileUnit = _companyFileList(j)
            FileUnitText = ""
            If PosUnitDept.PosUnitExists(FileUnit, FileUnitText) Then
                _companyFileList.RemoveAt(j)
            End If
        Next

        PosUnitDept = Nothing

        LoadScannedItems()

    End Sub

    Public Sub ScanForPosUnits()

        ' Only the BLUIZE sales type can be scanned, and any other type just shows a message.
        Dim SalesType As modEnums.enmSalesType = CType(cbSalesType.SelectedValue, modEnums.enmSalesType)

        If SalesType = modEnums.enmSalesType.BLUIZE Then

            ScanForPosUnitsBluezone()

        Else
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(384172), MsgBoxStyle.OkOnly, Nothing)
        End If

    End Sub

    Private Sub btnScan_Click(sender As Object, e As EventArgs)

        With _comodFiles.GlobalSettings.POSInterfaceSettings
            .PosInterfaceType = CType(cbSalesType.SelectedValue, modEnums.enmSalesType)
            .ServerName = Trim(txtServerName.Text)
        End With

        _comodFiles.GlobalSettings.UsingPOSInterface = chkEnableInterface.Checked

        ' During a capture a waiting overlay covers the form, and otherwise a delay cursor is
        ' shown. Either one is disposed as soon as the scan returns.
        If Not ControlHelpers.CaptureInProgress Then

            Using New DelayCursor(Me)

                ScanForPosUnits()

            End Using

        Else

            Using New ControlHelpers.WaitingOverlay(Me)

                ScanForPosUnits()

            End Using

        End If

        ' This closing message appears even when the scan exited early on an error.
        MessageDialogs.MessageBoxCompat.ShowMessage(Me, StringTable.StringTable.GetMessageText(384292), MsgBoxStyle.OkOnly, Nothing)

    End Sub

    ''' <summary>
    ''' Rebuilds cmbTills from the two lists, and also the NewLookDropDowncheckBox list when a
    ''' capture is in progress. Mapped units are filtered out again here, so the method can be
    ''' called on its own after the mapping changes.
    ''' </summary>
    Public Sub LoadScannedItems()

        Dim PosUnitDept As POSSalesSettings.clDeptCCPosUnitMapping

        cmbTills.Clear()

        If ControlHelpers.CaptureInProgress Then
            If NewLookDropDowncheckBox IsNot Nothing Then
                NewLookDropDowncheckBox.Items.Clear()
            End If
        End If

        Dim PosUnit As String
        Dim PosUnitText As String
        Dim FileUnit As String
        Dim FileUnitText As String
        Dim TillItem As String
        Dim FileItem As String

        PosUnitDept = _comodFiles.GlobalSettings.POSInterfaceSettings.PosUnitDepartmentMapping

        For k As Integer = _tillList.Count - 1 To 0 Step -1

            PosUnit = _tillList(k)

            PosUnitText = ""

            If PosUnitDept.PosUnitExists(PosUnit, PosUnitText) Then
                _tillList.RemoveAt(k)
            End If

        Next

        For j As Integer = _companyFileList.Count - 1 To 0 Step -1

            FileUnit = _companyFileList(j)

            FileUnitText = ""

            If PosUnitDept.PosUnitExists(FileUnit, FileUnitText) Then
                _companyFileList.RemoveAt(j)
            End If

        Next

        PosUnitDept = Nothing

        ' Tills come first, then company files, and each kind gets its own string-table prefix so
        ' the two can be told apart in the one drop-down.
        For k As Integer = 0 To _tillList.Count - 1

            TillItem = StringTable.StringTable.GetMessageText(383246) & _tillList(k)

            cmbTills.Add(TillItem, False)

            If ControlHelpers.CaptureInProgress Then
                If NewLookDropDowncheckBox IsNot Nothing Then
                    NewLookDropDowncheckBox.AddItem(TillItem, False)
                End If
            End If

        Next

        For j As Integer = 0 To _companyFileList.Count - 1

            FileItem = StringTable.StringTable.GetMessageText(383262) & _companyFileList(j)

            cmbTills.Add(FileItem, False)

            If ControlHelpers.CaptureInProgress Then
                If NewLookDropDowncheckBox IsNot Nothing Then
                    NewLookDropDowncheckBox.AddItem(FileItem, False)
                End If
            End If

        Next

    End Sub

    Private Sub btnResetPosUnit_Click(sender As Object, e As EventArgs)

        ' This empties the whole department mapping but does not reload the drop-down, so
        ' previously mapped units come back only after the next scan or a call to
        ' LoadScannedItems.
        _comodFiles.GlobalSettings.POSInterfaceSettings.PosUnitDepartmentMapping.Clear()

    End Sub
End Class
End Namespace
