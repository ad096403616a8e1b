' Sets up the accrual-import wizard form for one payroll format. ApplyPayrollFormat builds the
' layout, loads the two wizard step names into nssMain and picks the pay group for the current
' time. It then either loads the multi-site combos or fills the format combo through
' PopulateFormatCombo, and applies the grid info last. PopulateFormatCombo binds a two-column
' DataTable to nlcboFormat, with one built-in entry and, when a custom mapping matches, one custom
' entry. The Next and Previous handlers move nssMain between the same two step names, and the
' shared members are thin casts that let other code reach controls and helpers through
' Object-typed arguments.
Namespace WelroDex
Partial Public Class frmNewLookImportAccruals

    Inherits frmImportAccruals

#Region "Initialisation Code"

    ''' <summary>
    ''' The order matters here. BuildLayout runs first so the controls exist before items, combos
    ''' and columns are set, and SetGridInfo runs last so it sees any column inserted on the
    ''' multi-site path.
    ''' </summary>
    Private Sub ApplyPayrollFormat(ByVal ePayrollFormat As enmPayrollFormat)

        Dim lstItems As List(Of String)

        BuildLayout()

        ' These two entries are the only steps nssMain gets, and OnNextClicked and
        ' OnPreviousClicked compare against the same two message IDs to move between them.
        lstItems = New List(Of String)
        lstItems.Add(GetResourceString11(288828))
        lstItems.Add(GetResourceString11(323864))

        ' Only the formats listed here set _formLoaded to True. Any other format leaves the flag
        ' at whatever value it already had.
        Select Case ePayrollFormat
            Case enmPayrollFormat.MYOB, enmPayrollFormat.QUICKBOOKS, enmPayrollFormat.XERO_API,
                 enmPayrollFormat.MYOB_CLOUD, enmPayrollFormat.RECKON_HOSTED, enmPayrollFormat.KEYPAY,
                 enmPayrollFormat.XERO_WEB_AUTH_ONCE, enmPayrollFormat.MYOB_WEB_AUTH_ONCE, enmPayrollFormat.HR3,
                 enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE, enmPayrollFormat.MYOB_ADVANCED_API, enmPayrollFormat.MYOB_ACE,
                 enmPayrollFormat.KEYPAY_TIMES

                _formLoaded = True

        End Select

        nssMain.SetItems(lstItems)

        ' mpayUse holds the group from _comodFiles.Groups that applies at the current time, as
        ' returned by GetGroupAt.
        mpayUse = GetGroupAt(_comodFiles.Groups, GetCurrentTime())

        ' A multi-site import never calls PopulateFormatCombo, so the format combo is left as it
        ' was. A single-site ASCENDER import also skips the combo.
        If MultiSiteImport Then

            If ePayrollFormat = enmPayrollFormat.MICROPAY_DALSALIO Then
                ' Only the multi-site AlsaTia import gets this extra 40-wide text column, placed
                ' at index 1 before the grid info is applied.
                GetUsrColumns(UctGridConvertedData).Insert(1, 40, GetResourceString11(320590), uctGrid.enumType.TEXT, True, StringTable.StringTable.GetMessageText(320590), Nothing)
            End If

            LoadMultiSiteCombos()

        ElseIf ePayrollFormat <> enmPayrollFormat.ASCENDER Then

            PopulateFormatCombo(ePayrollFormat)

        End If

        SetGridInfo()

    End Sub

    ''' <summary>
    ''' Fills nlcboFormat with at most two entries. The first is a built-in entry whose value is the
    ''' format itself. The second is a custom-mapping entry whose value is the format times 1000,
    ''' added only when both a custom layout list and a matching mapping exist. If neither entry is
    ''' added, the method shows a message and closes the form.
    ''' </summary>
    Private Sub PopulateFormatCombo(ByVal ePayrollFormat As enmPayrollFormat)

        Dim sBatch As String
        Dim bHasMapping As Boolean
        Dim oMapping As clsGenericAccrImport.clsFileMapping
        Dim lstFormats As List(Of KeyValuePair(Of String, enmPayrollFormat))
        Dim sFormat As String
        Dim cboFormat As NewCombo
        Dim dtFormats As DataTable
        Dim kvpFormat As KeyValuePair(Of String, enmPayrollFormat)

        ' The items are cleared first so that calling this again does not add to entries left from
        ' an earlier call.
        ClearComboItems2(GetComboItems(GetNlcboFormat(Me)))

        ' The mapping lookup below is keyed on the payroll format together with this batch from
        ' the site at miSiteIndex, so different sites can give different results.
        sBatch = _comodFiles.GarviDex.Sites(miSiteIndex).PayGroupBatch

        ' The define-format button is hidden by default. It becomes visible again only when a
        ' custom mapping entry is added further down.
        SetControlVisible15(GetBtnDefineImportFormat2(Me), False)

        bHasMapping = False
        oMapping = Nothing
        oMapping = Helpers.ImportHelpers.LookupAccrualMapping(ePayrollFormat, sBatch)
        bHasMapping = oMapping IsNot Nothing

        lstFormats = New List(Of KeyValuePair(Of String, enmPayrollFormat))
        kvpFormat = New KeyValuePair(Of String, enmPayrollFormat)
        sFormat = ""

        ' Each group of related formats shares one display name. A format not listed here leaves
        ' sFormat empty, so no built-in entry is added for it.
        Select Case ePayrollFormat
            Case enmPayrollFormat.MICROPAY_DALSALIO, enmPayrollFormat.MICROPAY_MERIDIAN
                sFormat = StringTable.StringTable.GetMessageText(333116)

            Case enmPayrollFormat.MYOB, enmPayrollFormat.MYOB_CLOUD, enmPayrollFormat.MYOB_WEB_AUTH_ONCE,
                 enmPayrollFormat.MYOB_ADVANCED_API
                sFormat = StringTable.StringTable.GetMessageText(149172)

            Case enmPayrollFormat.QUICKBOOKS, enmPayrollFormat.RECKON_ONE, enmPayrollFormat.RECKON_HOSTED,
                 enmPayrollFormat.RECKON_HOSTED_AUTH_ONCE
                sFormat = GetResourceString11(333100)

            Case enmPayrollFormat.XERO_API, enmPayrollFormat.XERO_WEB_AUTH_ONCE
                sFormat = GetResourceString11(333072)

            Case enmPayrollFormat.KEYPAY, enmPayrollFormat.KEYPAY_TIMES
                sFormat = GetResourceString11(333084)

            Case enmPayrollFormat.ASCENDER
                sFormat = GetResourceString11(133298)

            Case enmPayrollFormat.HR3
                sFormat = GetResourceString11(142402)

            Case enmPayrollFormat.IPAYROLL
                sFormat = StringTable.StringTable.GetMessageText(144984)

        End Select

        ' The built-in entry is added only when a display name was found above.
        If CompareStrings15(sFormat, "", False) <> 0 Then
            kvpFormat = New KeyValuePair(Of String, enmPayrollFormat)(sFormat, ePayrollFormat)
            lstFormats.Add(kvpFormat)
        End If

        ' Two conditions are needed for the custom entry. The global custom layout list must be
        ' non-empty, and LookupAccrualMapping must have returned a mapping for this format and
        ' batch.
        If GetFileMappingCount(_comodFiles.GlobalSettings.ListOF_CustomAccrualImportLayout) > 0 Then

            If bHasMapping Then

                sFormat = ConcatTwoStrings(oMapping.ProfileName, GetResourceString11(333154))
                ' The value is multiplied by 1000 so that the custom entry's value differs from
                ' the built-in one. For example, a format whose integer value is 7 gets the value
                ' 7000 here, while its built-in entry keeps 7.
                kvpFormat = New KeyValuePair(Of String, enmPayrollFormat)(sFormat, CType(CInt(ePayrollFormat) * 1000, enmPayrollFormat))
                lstFormats.Add(kvpFormat)

                SetControlVisible15(btnDefineImportFormat, True)
                SetControlVisible15(GetFileDetailsGroup(Me), True)

            End If

        End If

        cboFormat = GetNlcboFormat(Me)

        ' The first column is the value column and the second is the display column. Each row is
        ' added as (integer value, display name) in that order, and the ValueMember and
        ' DisplayMember set below must use these same column names.
        dtFormats = New DataTable
        AddDataColumn(dtFormats.Columns, GetResourceString11(243714))
        GetDataColumns(dtFormats).Add(StringTable.StringTable.GetMessageText(32212))

        For Each kvpFormat In lstFormats
            dtFormats.Rows.Add(New Object() {CInt(kvpFormat.Value), kvpFormat.Key})
        Next

        cboFormat.DisplayMember = StringTable.StringTable.GetMessageText(32212)
        SetValueMember(cboFormat, StringTable.StringTable.GetMessageText(243714))
        SetComboDataSource(cboFormat, dtFormats)

        cboFormat = Nothing

        ' Selecting index 0 on an empty combo would throw, so the method closes the form and
        ' returns before reaching SetSelectedIndex when there are no entries.
        If GetComboItemCount2(GetComboItems(GetNlcboFormat(Me))) = 0 Then
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, GetResourceString11(870970), MsgBoxStyle.OkOnly, Nothing)
            Close()
            Return
        End If

        SetSelectedIndex(nlcboFormat, 0)

    End Sub

#End Region

    ''' <summary>
    ''' Moves forward only from the first step to the second. When nssMain is already on the second
    ''' step, the click changes nothing.
    ''' </summary>
    Private Sub OnNextClicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles nbtNext.Click

        Dim sValue As String

        sValue = nssMain(False).ToString()

        If CompareStrings15(sValue, StringTable.StringTable.GetMessageText(288828), False) = 0 Then
            GetNssMain(Me)(False) = GetResourceString11(323864)
        End If

    End Sub

    ''' <summary>
    ''' This reverses OnNextClicked: it moves back to the first step only when nssMain currently
    ''' shows the second.
    ''' </summary>
    Private Sub OnPreviousClicked(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim sValue As String

        sValue = ConvertToString2(nssMain(False))

        If CompareStrings15(sValue, StringTable.StringTable.GetMessageText(323864), False) = 0 Then
            GetNssMain(Me)(False) = StringTable.StringTable.GetMessageText(288828)
        End If

    End Sub

    ''' <summary>
    ''' This setter, like the others of its kind below, casts target to this form and value to the
    ''' control type before assigning the field. DirectCast throws InvalidCastException if either
    ''' object has another type.
    ''' </summary>
    Friend Shared Sub SetTitleBarControl(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportAccruals).NewTitleBar1 = DirectCast(value, NewTitleBar)
    End Sub

    Friend Shared Sub SetPreviousButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportAccruals).nbtPrevious = DirectCast(value, NewButton)
    End Sub

    Friend Shared Sub SetNextButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportAccruals).nbtNext = DirectCast(value, NewButton)
    End Sub

    Friend Shared Sub SetCancelButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportAccruals).nbtCancel = DirectCast(value, NewButton)
    End Sub

    Friend Shared Sub SetImportPanel(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportAccruals).nlpnlImport = DirectCast(value, System.Windows.Forms.Panel)
    End Sub

    Friend Shared Sub SetCheckAllBox(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportAccruals).nlchkCheckAll = DirectCast(value, NewCheckBox)
    End Sub

    Friend Shared Sub SetFileDetailsGroup(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportAccruals).nlgrpFileDetails = DirectCast(value, System.Windows.Forms.GroupBox)
    End Sub

    Friend Shared Sub SetImportButton(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportAccruals).nlbtnImport = DirectCast(value, NewButton)
    End Sub

    Friend Shared Sub SetSelectFileTextBox(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportAccruals).nltxtSelectFile = DirectCast(value, NewTextBox)
    End Sub

    Friend Shared Sub SetFormatCombo(ByVal target As Object, ByVal value As Object)
        DirectCast(target, frmNewLookImportAccruals).nlcboFormat = DirectCast(value, NewCombo)
    End Sub

    ''' <summary>
    ''' Suspends layout on any Control, so callers can batch changes before resuming it.
    ''' </summary>
    Friend Shared Sub SuspendControlLayout22(ByVal target As Object)
        DirectCast(target, System.Windows.Forms.Control).SuspendLayout()
    End Sub

    Friend Shared Function GetBottomPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportAccruals).pnlBottom
    End Function

    Friend Shared Function GetPanel18(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportAccruals).Panel1
    End Function

    Friend Shared Function GetDiagsPanel2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportAccruals).pnlDiags
    End Function

    ''' <summary>
    ''' Starts ISupportInitialize batch initialisation on the target, which must implement that
    ''' interface or the cast fails.
    ''' </summary>
    Friend Shared Sub BeginInitControl(ByVal target As Object)
        DirectCast(target, System.ComponentModel.ISupportInitialize).BeginInit()
    End Sub

    Friend Shared Function GetStatsGrid2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportAccruals).nlgrdStats
    End Function

    Friend Shared Function GetFormatPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportAccruals).nlpnlFormat
    End Function

    Friend Shared Function GetFileDetailsGroupControl(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportAccruals).nlgrpFileDetails
    End Function

    Friend Shared Function GetConvertedDataGrid(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportAccruals).UctGridConvertedData
    End Function

    Friend Shared Sub SetControlLocation(ByVal target As Object, ByVal value As System.Drawing.Point)
        DirectCast(target, System.Windows.Forms.Control).Location = value
    End Sub

    ''' <summary>
    ''' Returns the message text as Object. The call sites that use this wrapper get the same text
    ''' as those that call GetMessageText directly.
    ''' </summary>
    Friend Shared Function GetResourceString11(ByVal id As Integer) As Object
        Return StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Sub SetAdvancedText(ByVal target As Object, ByVal value As Object)
        DirectCast(target, uctGrid).usrAdvanced = CStr(value)
    End Sub

    Friend Shared Function GetWizardOnePanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportAccruals).pnlWizardOne
    End Function

    Friend Shared Sub SetControlDock(ByVal target As Object, ByVal value As System.Windows.Forms.DockStyle)
        DirectCast(target, System.Windows.Forms.Control).Dock = value
    End Sub

    Friend Shared Sub SetControlSize10(ByVal target As Object, ByVal value As System.Drawing.Size)
        DirectCast(target, System.Windows.Forms.Control).Size = value
    End Sub

    Friend Shared Function GetDataFormatLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportAccruals).lblDataFormat
    End Function

    Friend Shared Function GetDataFormatCombo(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportAccruals).cboDataFormat
    End Function

    ''' <summary>
    ''' Forwards to the helper on frmLorvoNoConfig, so the combo's item collection is reached the
    ''' same way across forms.
    ''' </summary>
    Friend Shared Function GetComboItems(ByVal target As Object) As Object
        Return Global.WelroDex.frmLorvoNoConfig.GetComboItems(target)
    End Function

    Friend Shared Function GetCurrentTime() As Date
        Return Global.App.RosterHelpers.GetCurrentTime()
    End Function

    Friend Shared Sub ClearComboItems2(ByVal target As Object)
        Global.WelroDex.frmSMSSend.ClearComboItems(target)
    End Sub

    ''' <summary>
    ''' Callers here treat a result of 0 as equal, and they always pass textCompare as False.
    ''' </summary>
    Friend Shared Function CompareStrings15(ByVal left As Object, ByVal right As Object, ByVal textCompare As Boolean) As Integer
        Return Global.App.RosterHelpers.CompareStrings(left, right, textCompare)
    End Function

    ''' <summary>
    ''' OnPreviousClicked uses this wrapper to turn the current nssMain value into a string before
    ''' comparing it.
    ''' </summary>
    Friend Shared Function ConvertToString2(ByVal a As Object) As Object
        Return Global.RosterPrinting2.RosterPrintHelper.ConvertToString(a)
    End Function

    Friend Shared Function GetBtnDefineImportFormat2(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportAccruals).btnDefineImportFormat
    End Function

    Friend Shared Function GetComboItemCount2(ByVal target As Object) As Integer
        Return Global.WelroDex.frmSMSSend.GetComboItemCount(target)
    End Function

    Friend Shared Function GetDataColumns(ByVal target As Object) As Object
        Return DirectCast(target, DataTable).Columns
    End Function

    Friend Shared Function GetFileDetailsGroup(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportAccruals).nlgrpFileDetails
    End Function

    ''' <summary>
    ''' A Nothing target passes through DirectCast unchanged, and the Count call then throws
    ''' NullReferenceException. An empty list returns 0, which stops the custom entry from being
    ''' added.
    ''' </summary>
    Friend Shared Function GetFileMappingCount(ByVal target As Object) As Integer
        Return DirectCast(target, List(Of clsGenericAccrImport.clsFileMapping)).Count
    End Function

    Friend Shared Function GetNlcboFormat(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportAccruals).nlcboFormat
    End Function

    Friend Shared Function GetNssMain(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookImportAccruals).nssMain
    End Function

    Friend Shared Function GetUsrColumns(ByVal target As Object) As Object
        Return DirectCast(target, uctGrid).usrColumns
    End Function

    ''' <summary>
    ''' The combo reads its items from this DataSource, so the DisplayMember and ValueMember names
    ''' must match the table's columns.
    ''' </summary>
    Friend Shared Sub SetComboDataSource(ByVal target As Object, ByVal value As Object)
        DirectCast(target, NewCombo).DataSource = value
    End Sub

    Friend Shared Sub SetControlVisible15(ByVal control As Object, ByVal visible As Boolean)
        Global.Availability.Dialogs.AvailabilityForm.SetControlVisible(control, visible)
    End Sub

    ''' <summary>
    ''' Throws if the combo holds no items, which is why PopulateFormatCombo returns early when the
    ''' list is empty.
    ''' </summary>
    Friend Shared Sub SetSelectedIndex(ByVal target As Object, ByVal value As Integer)
        DirectCast(target, NewCombo).SelectedIndex = value
    End Sub

    ''' <summary>
    ''' The value arrives as Object from the message table and is cast to String. It must therefore
    ''' be a String or Nothing.
    ''' </summary>
    Friend Shared Sub SetValueMember(ByVal target As Object, ByVal value As Object)
        DirectCast(target, ListControl).ValueMember = DirectCast(value, String)
    End Sub

    ''' <summary>
    ''' PopulateFormatCombo uses this to build the custom entry's label from the mapping's
    ''' ProfileName followed by a fixed message text.
    ''' </summary>
    Friend Shared Function ConcatTwoStrings(ByVal first As Object, ByVal second As Object) As Object
        Return Global.App.RosterHelpers.ConcatStrings(first, second)
    End Function
End Class
End Namespace
