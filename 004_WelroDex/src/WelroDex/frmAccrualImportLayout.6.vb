' Builds the label layout of the accrual import form, where each ColumnMapping carries a
' BoundControl label that ends up in one of three flow panels. BuildImportLayout fills the
' key-field set, the column-position set and the accrual-code set from the payroll format, the
' layout radio buttons and the accrual sources. LoadAccrualEntries fills the accrual-code set
' first from MYOB mappings and otherwise defers to the import-helper lookup or AccrualCodeList.
' Accrual-code labels are deduplicated by name against the other two sets before any name prefixes
' are applied.
Namespace WelroDex
Partial Public Class frmAccrualImportLayout
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each call replaces LayoutMapping, may replace SecondLayoutMapping and refills
    ''' ThirdLayoutMapping, then rebuilds all three panels from them.
    ''' </summary>
    Private Sub BuildImportLayout()
        LayoutMapping = New ColumnMappingSet From
            {
                New ColumnMapping(CStr(GetResourceByIndex(25382)), CStr(GetResourceByIndex(50742)), Nothing),
                New ColumnMapping(CStr(GetResourceByIndex(25410)), CStr(GetResourceByIndex(80294)), Nothing),
                New ColumnMapping(CStr(GetResourceByIndex(25432)), CStr(GetResourceByIndex(80294)), Nothing),
                New ColumnMapping(StringResources2.StringTable.GetMessageText(25584), CStr(GetResourceByIndex(189856)), Nothing),
                New ColumnMapping(CStr(GetResourceByIndex(25480)), StringResources2.StringTable.GetMessageText(189850), Nothing),
                New ColumnMapping(CStr(GetResourceByIndex(25520)), StringResources2.StringTable.GetMessageText(313758), Nothing)
            }
        ' TABS format adds two more key fields, giving eight instead of six.
        If ForPayrollFormat = modEnums.enmPayrollFormat.TABS Then
            LayoutMapping.Add(New ColumnMapping(CStr(GetResourceByIndex(25294)), CStr(GetResourceByIndex(189856)), Nothing))
            LayoutMapping.Add(New ColumnMapping(CStr(GetResourceByIndex(25338)), CStr(GetResourceByIndex(189856)), Nothing))
        End If

        ' If neither radio button is checked, SecondLayoutMapping is not reassigned and keeps
        ' whatever set it held before this call.
        If rdSdownAcrrualAcross.Checked Then
            SecondLayoutMapping = New ColumnMappingSet From
                {
                    New ColumnMapping(CStr(GetResourceByIndex(313658)), CStr(GetResourceByIndex(50742)), Nothing),
                    New ColumnMapping(CStr(GetResourceByIndex(313710)), CStr(GetResourceByIndex(50742)), Nothing),
                    New ColumnMapping(StringResources2.StringTable.GetMessageText(313586), StringResources2.StringTable.GetMessageText(80294), Nothing)
                }
        ElseIf rdDataDown.Checked Then
            SecondLayoutMapping = New ColumnMappingSet From
                {
                    New ColumnMapping(StringResources2.StringTable.GetMessageText(25906), StringResources2.StringTable.GetMessageText(50742), Nothing),
                    New ColumnMapping(CStr(GetResourceByIndex(25942)), CStr(GetResourceByIndex(80294)), Nothing)
                }
            ' The data-down layout also adds a seventh (or, for TABS, ninth) key field.
            LayoutMapping.Add(New ColumnMapping(StringResources2.StringTable.GetMessageText(25854), CStr(GetResourceByIndex(313764)), Nothing))
        End If

        ' This branch runs only when LoadAccrualEntries returns False, which leaves
        ' ThirdLayoutMapping empty.
        If Not LoadAccrualEntries() Then
            Dim fileLayout As clsGenericAccrImport.clsFileMapping = Nothing
            fileLayout = Helpers.ImportHelpers.LookupAccrualMapping(ForPayrollFormat, PayGroupBatch)
            ' An AccrualCodeList that is already set is kept and never overwritten by the
            ' looked-up layout.
            If AccrualCodeList Is Nothing AndAlso fileLayout IsNot Nothing AndAlso fileLayout.AccrualInfo.Count > 0 Then
                AccrualCodeList = New List(Of String)
                For Each ColPair As clsGenericAccrImport.ColCodePair In fileLayout.AccrualInfo
                    AccrualCodeList.Add(ColPair.AccrualName)
                Next
            End If

            If AccrualCodeList IsNot Nothing AndAlso AccrualCodeList.Count > 0 Then
                For Each AccrualInDB As String In AccrualCodeList
                    ' Empty accrual names are skipped so that no blank label is created.
                    If AccrualInDB <> "" Then
                        ThirdLayoutMapping.Add(New ColumnMapping(AccrualInDB, "", Nothing))
                    End If
                Next
            End If
        End If

        ' Panels are cleared before refilling so that repeated calls do not stack duplicate
        ' labels.
        fpKeyfields.Controls.Clear()
        fpKeyfields.Padding = New System.Windows.Forms.Padding(10)
        fpcolpos.Controls.Clear()
        fpcolpos.Padding = New System.Windows.Forms.Padding(10)
        fpAccrualCodeFields.Controls.Clear()
        fpAccrualCodeFields.Padding = New System.Windows.Forms.Padding(10)

        ' Duplicates are found by comparing control names before the prefixes below are added, so
        ' this loop must run before the other two sets are renamed.
        For Each x In ThirdLayoutMapping
            Dim alreadyListed As Boolean = False
            For Each other In SecondLayoutMapping
                If x.BoundControl.Name = other.BoundControl.Name Then
                    alreadyListed = True
                End If
            Next
            If Not alreadyListed Then
                For Each other In LayoutMapping
                    If x.BoundControl.Name = other.BoundControl.Name Then
                        alreadyListed = True
                    End If
                Next
            End If
            If Not alreadyListed Then
                x.BoundControl.Name = CStr(GetResourceByIndex(313438)) & x.BoundControl.Name
                ' The CType to Label throws InvalidCastException if a BoundControl is not a Label.
                WireLabelEvents(CType(x.BoundControl, Label))
                fpAccrualCodeFields.Controls.Add(x.BoundControl)
            End If
        Next

        For Each x In LayoutMapping
            x.BoundControl.Name = StringResources2.StringTable.GetMessageText(313458) & x.BoundControl.Name
            WireLabelEvents(CType(x.BoundControl, Label))
            fpKeyfields.Controls.Add(x.BoundControl)
        Next

        For Each x In SecondLayoutMapping
            x.BoundControl.Name = CStr(GetResourceByIndex(313480)) & x.BoundControl.Name
            WireLabelEvents(CType(x.BoundControl, Label))
            fpcolpos.Controls.Add(x.BoundControl)
            ' The flow break puts each column-position label on its own row.
            fpcolpos.SetFlowBreak(x.BoundControl, True)
        Next
    End Sub

    ''' <summary>
    ''' Indicate if an accrual's activity is using MYOB data helper
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function LoadAccrualEntries() As Boolean
        ' The set is cleared even when the function returns False.
        ThirdLayoutMapping.Clear()

        ' Returns False when there are no MYOB accrual mappings or when a custom layout list
        ' exists, so the caller falls back to the lookup.
        If Mappings.MYOB.AccrualMappings.Count = 0 OrElse Mappings.ListOF_CustomAccrualImportLayout IsNot Nothing Then
            Return False
        End If

        For Each kv In Mappings.MYOB.AccrualMappings
            ' Returns True even when no entry matches PayGroupBatch; ThirdLayoutMapping then stays
            ' empty and the caller's fallback does not run.
            If kv.Batch = PayGroupBatch Then
                ThirdLayoutMapping.Add(New ColumnMapping(kv.AccrualName, "", Nothing))
            End If
        Next
        Return True
    End Function
End Class
End Namespace
