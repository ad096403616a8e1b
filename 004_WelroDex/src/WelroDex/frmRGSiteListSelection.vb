' Partial form class holding the site list form's events, three grid cell styles and a set of
' shared accessors. The accessors let callers that only hold Object references reach this form's
' controls or call helpers in other modules. Each accessor casts its argument with DirectCast, so
' an argument of another type throws InvalidCastException, and Nothing fails when a member is read
' from it. Dispose releases the component container before the base form is disposed. A get/set
' pair exposes the filter timer, and RowsInList counts the grid's data rows.
Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmRGSiteListSelection
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base Dispose runs even if disposing the components throws;
        ' the container is released only on explicit disposal (disposing True) and only when it is
        ' not Nothing.
        Try
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer

    Public Event GridSelectionChanged As GridSelectionChangedEventHandler
    Public Event GridLoaded As GridLoadedEventHandler

    ''' <summary>
    ''' These three styles start as Nothing, and nothing in this class assigns them.
    ''' </summary>
    Private _defaultCellStyle As C1.Win.C1FlexGrid.CellStyle
    Private SubmittedCellStyle As C1.Win.C1FlexGrid.CellStyle
    Private ProcessedCellStyle As C1.Win.C1FlexGrid.CellStyle

    ''' <summary>
    ''' The integer id goes to the string table's message lookup, and the text comes back typed as
    ''' Object.
    ''' </summary>
    Friend Shared Function GetResourceByIndex(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' All three arguments are passed on unchanged, so the column may be an index or a name,
    ''' whichever the target helper accepts.
    ''' </summary>
    Friend Shared Function GetGridCell(ByVal grid As Object, ByVal row As Integer, ByVal col As Object) As Object
        Return Global.WelroDex.clsFormWrappers.frmRGClockOnDepartmentandRoleMobileOnly.GetGridCell(grid, row, col)
    End Function

    Friend Shared Function GetListViewItemCount(ByVal target As Object) As Integer
        Return Global.WelroDex.frmSMSSend.GetListViewItemCount(target)
    End Function

    Friend Shared Function IsCheckBoxChecked(ByVal checkBox As Object) As Boolean
        Return Global.Availability.Dialogs.AvailabilityForm.IsCheckBoxChecked(checkBox)
    End Function

    Friend Shared Function ToLowerText(ByVal text As Object) As Object
        Return Global.WelroDex.clsSiteFiles.ToLowerText(text)
    End Function

    Friend Shared Function TrimText(ByVal text As Object) As Object
        Return Global.WelroDex.Xero.modXero.TrimText(text)
    End Function

    ''' <summary>
    ''' The Get accessors from here on return the field itself, not a copy, so callers change the
    ''' live control on the form.
    ''' </summary>
    Friend Shared Function GetBtnClear(ByVal target As Object) As Object
        Return DirectCast(target, frmRGSiteListSelection).btnClear
    End Function

    Friend Shared Function GetChkReportAsSubsites(ByVal target As Object) As Object
        Return DirectCast(target, frmRGSiteListSelection).chkReportAsSubsites
    End Function

    Friend Shared Function GetChkStatesToggle(ByVal target As Object) As Object
        Return DirectCast(target, frmRGSiteListSelection).chkstatestoggle
    End Function

    Friend Shared Function GetChkToggle(ByVal target As Object) As Object
        Return DirectCast(target, frmRGSiteListSelection).chkToggle
    End Function

    Friend Shared Function GetChkToggleAllBatches(ByVal target As Object) As Object
        Return DirectCast(target, frmRGSiteListSelection).chkToggleAllBatches
    End Function

    Friend Shared Function GetChkToggleReportGroups(ByVal target As Object) As Object
        Return DirectCast(target, frmRGSiteListSelection).chkToggleReportGroups
    End Function

    Friend Shared Function GetDtTsEndDate(ByVal target As Object) As Object
        Return DirectCast(target, frmRGSiteListSelection).dtTsEndDate
    End Function

    ''' <summary>
    ''' The target must be a ListView itself, not this form.
    ''' </summary>
    Friend Shared Function GetListItems(ByVal target As Object) As Object
        Return DirectCast(target, ListView).Items
    End Function

    Friend Shared Function GetLvReportGroups(ByVal target As Object) As Object
        Return DirectCast(target, frmRGSiteListSelection)._lvReportGroups
    End Function

    Friend Shared Function GetLvwBatches(ByVal target As Object) As Object
        Return DirectCast(target, frmRGSiteListSelection)._lvwbatches
    End Function

    Friend Shared Function GetLvwStates(ByVal target As Object) As Object
        Return DirectCast(target, frmRGSiteListSelection)._lvwstates
    End Function

    Friend Shared Function GetTxtFilter(ByVal target As Object) As Object
        Return DirectCast(target, frmRGSiteListSelection).txtfilter
    End Function

    Friend Shared Function GetUcbyTsControl(ByVal target As Object) As Object
        Return DirectCast(target, frmRGSiteListSelection).ucbyTS
    End Function

    Friend Shared Function GetUcGBBatches(ByVal target As Object) As Object
        Return DirectCast(target, frmRGSiteListSelection).ucGBBatches
    End Function

    ''' <summary>
    ''' Changing Checked raises ItemChecked on the owning ListView, so callers that must not trigger
    ''' their handler can detach it with RemoveItemCheckedHandler first and reattach it afterwards.
    ''' </summary>
    Friend Shared Sub SetItemChecked(ByVal target As Object, ByVal value As Boolean)
        DirectCast(target, ListViewItem).Checked = value
    End Sub

    Friend Function GetFilterTimer() As Timer
        Return tmrFilter
    End Function

    Friend Shared Function ConcatTwoStrings(ByVal first As Object, ByVal second As Object) As Object
        Return Global.App.RosterHelpers.ConcatStrings(first, second)
    End Function

    Friend Shared Function FindSiteIndex(ByVal sites As Object, ByVal siteName As Object) As Integer
        Return DirectCast(sites, Global.WelroDex.clGarviDexSettings.clSites).IndexOf(CStr(siteName))
    End Function

    ''' <summary>
    ''' Removing a handler that is not attached does nothing, while adding the same handler twice
    ''' makes it run twice per event.
    ''' </summary>
    Friend Shared Sub RemoveItemCheckedHandler(ByVal listView As Object, ByVal handler As Object)
        RemoveHandler DirectCast(listView, ListView).ItemChecked, DirectCast(handler, ItemCheckedEventHandler)
    End Sub

    Friend Shared Sub AddItemCheckedHandler(ByVal listView As Object, ByVal handler As Object)
        AddHandler DirectCast(listView, ListView).ItemChecked, DirectCast(handler, ItemCheckedEventHandler)
    End Sub

    ''' <summary>
    ''' An index outside 0 to Count - 1 throws ArgumentOutOfRangeException.
    ''' </summary>
    Friend Shared Function GetListItemAt(ByVal items As Object, ByVal index As Integer) As Object
        Return DirectCast(items, ListView.ListViewItemCollection)(index)
    End Function

    ' The column names are the words themselves; no translation table is held here.
    Friend Shared Function DoTranslation(ByVal text As Object) As String
        Return CStr(text)
    End Function

    ' Loads the sites this window can report on (the window's site files and the page indexes).
    Friend Shared Sub ApplyFormStyle(ByVal target As Object)
        CompilerShims.RosterHelpers.RefreshSiteAccess(DirectCast(target, Form))
    End Sub

    ' The filter timer: stopped while a filter runs and started again at its end.
    Friend Shared Function GetSelectedSiteData(ByVal target As Object) As Object
        ' Casts the target to this form and returns what GetFilterTimer gives, which is the
        ' tmrFilter field.
        Return DirectCast(target, frmRGSiteListSelection).GetFilterTimer()
    End Function

    Friend Shared Function IsNotEqualConditional(ByVal first As Object, ByVal second As Object, ByVal TextCompare As Boolean) As Boolean
        ' CompareString returns 0 for equal strings, and TextCompare True ignores case: "Site"
        ' against "site" gives 0, so the result is False; with TextCompare False the same pair
        ' gives True.
        Return Microsoft.VisualBasic.CompilerServices.Operators.CompareString(CStr(first), CStr(second), TextCompare) <> 0
    End Function

    Friend Shared Sub SetGridCellByName(ByVal grid As Object, ByVal row As Integer, ByVal columnName As Object, ByVal value As Object)
        ' The column is chosen by name, so the name is converted to a string before the indexer is
        ' used.
        DirectCast(grid, C1.Win.C1FlexGrid.C1FlexGridBase)(row, CStr(columnName)) = value
    End Sub

    Friend Shared Function InvokeFormMethod(ByVal target As Object) As Object
        ' Returns the form's LoadTimer member; nothing is invoked.
        Return DirectCast(target, frmRGSiteListSelection).LoadTimer
    End Function

    Friend Sub SetFilterTimer(ByVal value As Timer)
        ' The old timer is replaced as it stands, and it is neither stopped nor disposed here.
        tmrFilter = value
    End Sub

    ''' <summary>The site grid seen as a list (this form holds it).</summary>
    Public ReadOnly Property GridSiteManager As frmRGSiteListSelection
        Get
            Return Me
        End Get
    End Property

    ''' <summary>The site rows the grid lists, the header row left out.</summary>
    Public ReadOnly Property RowsInList As Integer
        Get
            ' Fixed rows are the header rows, so with 11 rows of which 1 is fixed the property
            ' returns 10, and an empty list returns 0.
            Return grdSiteList.Rows.Count - grdSiteList.Rows.Fixed
        End Get
    End Property
End Class
End Namespace
