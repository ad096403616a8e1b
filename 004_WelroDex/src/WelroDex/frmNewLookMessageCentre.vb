' Declares the message centre form's controls and working state, releases its designer components
' on dispose, and exposes shared helper functions. Most helpers take the form as Object, cast it
' with DirectCast and hand back one named control. The rest forward their arguments unchanged to
' shared routines in other modules: string table, roster, Xero, SMS, availability and portal
' helpers. The lists, tables and notes start as Nothing. IsValidStaffCode rejects every code until
' _departmentList is assigned. Portal data comes back as a DataTable through LoadDataTable, and
' DataConnection names the portal server.
Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmNewLookMessageCentre
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses in the other partial files bind to these controls. Assigning
    ''' a new instance moves the handlers to that instance.
    ''' </summary>
    Friend WithEvents NewTitleBar1 As NewTitleBar
    ''' <summary>
    ''' nssMain is the control returned by both GetNotesTabs and GetViewSelector, so either name
    ''' gives this one control.
    ''' </summary>
    Friend WithEvents nssMain As ClientControls.ButtonListPanel
    Friend WithEvents scmain As System.Windows.Forms.SplitContainer
    Friend WithEvents pnlDepartments As System.Windows.Forms.Panel
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents nlchkSelAllorNone As WelroDex.NewCheckBox
    Friend WithEvents nlGrdStaff As WelroDex.NewFlexGrid
    Friend WithEvents pnlmsg As System.Windows.Forms.Panel
    Friend WithEvents pnlReplyTo As System.Windows.Forms.Panel
    Friend WithEvents pnlCosts As System.Windows.Forms.Panel
    Friend WithEvents nltxtFromEmail As WelroDex.NewTextBox
    Friend WithEvents nlchkReadReceipt As WelroDex.NewCheckBox
    Friend WithEvents nlPnlAttach As System.Windows.Forms.Panel
    Friend WithEvents nltxtEmailSubject As WelroDex.NewTextBox
    Friend WithEvents lblTotCost As WelroDex.NewLabel
    Friend WithEvents lblMsgCount As WelroDex.NewLabel
    Friend WithEvents lblMsgLen As WelroDex.NewLabel
    Friend WithEvents nllblSMS As WelroDex.NewLabel
    Friend WithEvents nbtsend As WelroDex.NewButton
    Friend WithEvents nbtCancel As WelroDex.NewButton
    Friend WithEvents nllblCount As WelroDex.NewLabel
    Friend WithEvents MessageBodyTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MessagesSplitContainer As System.Windows.Forms.SplitContainer
    Friend WithEvents scClockingNote As System.Windows.Forms.SplitContainer
    Friend WithEvents NoteTopPanel As System.Windows.Forms.Panel
    Friend WithEvents btnDelNote As WelroDex.NewButton
    Friend WithEvents chkReqEmpConfirm As WelroDex.NewCheckBox
    Friend WithEvents txtNotes As System.Windows.Forms.TextBox
    Friend WithEvents dtClockNoteEnd As WelroDex.NewDateTimePicker
    Friend WithEvents NewLabel9 As WelroDex.NewLabel
    Friend WithEvents dtClockNoteStart As WelroDex.NewDateTimePicker
    Friend WithEvents lvwNotes As WelroDex.NewListView
    Friend WithEvents Info As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnNewNote As WelroDex.NewButton
    Friend WithEvents pnlClockNotesTo As System.Windows.Forms.Panel
    Friend WithEvents rdNoteToDepartment As WelroDex.NewRadioButton
    Friend WithEvents rdNoteToStaff As WelroDex.NewRadioButton
    Friend WithEvents txtclocknote As System.Windows.Forms.TextBox
    Friend WithEvents btneditclocknote As WelroDex.NewButton
    Friend WithEvents pnlclocknotesmsgarea As System.Windows.Forms.Panel
    Friend WithEvents pnlsportnotedesc As System.Windows.Forms.Panel
    Friend WithEvents txtPortalNoteTitle As WelroDex.NewTextBox
    Friend WithEvents NewLabel12 As WelroDex.NewLabel
    Friend WithEvents rdBulkEmail As WelroDex.NewRadioButton
    Friend WithEvents rdSingleEmail As WelroDex.NewRadioButton
    Friend WithEvents nlchkSendTomobiles As WelroDex.NewCheckBox

    Private _batchStarted As Boolean
    Private _selectedStaff As clStaff
    ''' <summary>
    ''' These collections have no initialiser and stay Nothing until assigned. Calling a member
    ''' before that raises NullReferenceException.
    ''' </summary>
    Private _attachmentPaths As List(Of String)
    ''' <summary>
    ''' Public, so code outside the form can read it.
    ''' </summary>
    Public retCancelled As Boolean
    ''' <summary>
    ''' An Integer field starts at 0, which is also the first valid list index, so this value alone
    ''' cannot mean that no note is selected.
    ''' </summary>
    Private _selectedNoteIndex As Integer
    Private _excludedNoteTypes As List(Of String)
    Private _emailAddresses As List(Of String)
    ''' <summary>
    ''' This is the only list IsValidStaffCode reads; while it is Nothing, every staff code is
    ''' rejected.
    ''' </summary>
    Private _departmentList As List(Of String)
    Private _deptNoteNames As List(Of String)
    Private _activePortalUsers As List(Of String)
    ''' <summary>
    ''' SortedList keeps its keys sorted. Add with a key already present throws ArgumentException,
    ''' so duplicates must be checked first or written through the indexer.
    ''' </summary>
    Private _groupedCodes As SortedList(Of String, List(Of String))
    Private _filterText As String
    Private _attachmentFolder As String
    Private _lastTabIndex As Integer
    ''' <summary>
    ''' LoadDataTable returns Nothing when the portal gives no table, so code reading these tables
    ''' has to allow for Nothing even after a query.
    ''' </summary>
    Private _staffTable As DataTable
    Private _departmentTable As DataTable
    ''' <summary>
    ''' This follows the same SortedList rule as _groupedCodes: keys stay ordered, and calling Add
    ''' with a key already present throws ArgumentException.
    ''' </summary>
    Private _departmentGroups As SortedList(Of String, List(Of String))
    Private _sqlUtils As Utils
    ''' <summary>
    ''' _activeNote and _currentNotes share the ObsaTo.Core.Notes type, and both are Nothing until
    ''' assigned.
    ''' </summary>
    Private _activeNote As ObsaTo.Core.Notes
    Private _currentNotes As ObsaTo.Core.Notes
    ''' <summary>
    ''' Shared, so one reference is held for the whole type rather than per form instance.
    ''' </summary>
    Private Shared _defaultInstance As frmNewLookMessageCentre

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form is disposed even when disposing the component
        ' container throws. Without it, window handles and child controls would be left
        ' undisposed.
        Try
            ' Managed components are released only when disposing is True. On the finalizer path
            ' they may already be finalized and must not be touched.
            If disposing Then
                ' The container can be Nothing when the form holds no designer components, so it
                ' is checked before use.
                If _components IsNot Nothing Then
                    ' Disposing the container also disposes each component registered in it, so
                    ' those components need no separate cleanup.
                    _components.Dispose()
                End If
            End If
        Finally
            ' Passing disposing through unchanged lets the base Form apply the same managed versus
            ' finalizer split to its own handle and child controls.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' GetResourceString and GetStringResource both pass the id unchanged to
    ''' StringTable.GetMessageText, so they return the same text for the same id.
    ''' </summary>
    Friend Shared Function GetResourceString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function GetStringResource(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Both truePart and falsePart are evaluated by the caller before this call runs, unlike the If
    ''' operator. A part that throws when the condition is False therefore still throws.
    ''' </summary>
    Friend Shared Function ChooseValue(ByVal condition As Boolean, ByVal truePart As Object, ByVal falsePart As Object) As Object
        Return Global.App.RosterHelpers.ChooseValue(condition, truePart, falsePart)
    End Function

    ''' <summary>
    ''' ConcatFourStrings and TrimText forward to modXero, while ConcatTwoStrings forwards to
    ''' RosterHelpers.ConcatStrings, so two- and four-part joins run in different modules.
    ''' </summary>
    Friend Shared Function ConcatFourStrings(ByVal first As Object, ByVal second As Object, ByVal third As Object, ByVal fourth As Object) As Object
        Return Global.WelroDex.Xero.modXero.ConcatFourStrings(first, second, third, fourth)
    End Function

    Friend Shared Function FormatValue(ByVal value As Object, ByVal style As Object) As Object
        Return Global.App.RosterHelpers.FormatValue(value, style)
    End Function

    Friend Shared Function GetFileSystem(ByVal computer As Object) As Object
        Return Global.App.RosterHelpers.GetFileSystem(computer)
    End Function

    ''' <summary>
    ''' These three helpers forward to shared members of frmSMSSend, so the counts and text they
    ''' return are worked out there.
    ''' </summary>
    Friend Shared Function GetSmsUsageCount(ByVal target As Object) As Integer
        Return Global.WelroDex.frmSMSSend.GetSmsUsageCount(target)
    End Function

    Friend Shared Function GetStringListCount(ByVal target As Object) As Integer
        Return Global.WelroDex.frmSMSSend.GetStringListCount(target)
    End Function

    Friend Shared Function GetTextBoxText(ByVal target As Object) As Object
        Return Global.WelroDex.frmSMSSend.GetTextBoxText(target)
    End Function

    Friend Shared Function IntToText(ByVal value As Integer) As Object
        Return Global.CompilerShims.RosterHelpers.IntToText(value)
    End Function

    ''' <summary>
    ''' The checked state is read by AvailabilityForm.IsCheckBoxChecked; this form only passes the
    ''' control through.
    ''' </summary>
    Friend Shared Function IsCheckBoxChecked(ByVal checkBox As Object) As Boolean
        Return Global.Availability.Dialogs.AvailabilityForm.IsCheckBoxChecked(checkBox)
    End Function

    Friend Shared Function IsEntryTerminated(ByVal entry As Object) As Boolean
        Return Global.RosterPrinting2.RosterPrintHelper.IsEntryTerminated(entry)
    End Function

    Friend Shared Function ReplaceText(ByVal text As Object, ByVal oldValue As Object, ByVal newValue As Object) As Object
        Return Global.CompilerShims.RosterHelpers.ReplaceText(text, oldValue, newValue)
    End Function

    Friend Shared Function ToStringValue(ByVal text As Object) As Object
        Return Global.CompilerShims.RosterHelpers.ToStringValue(text)
    End Function

    Friend Shared Function TrimText(ByVal text As Object) As Object
        Return Global.WelroDex.Xero.modXero.TrimText(text)
    End Function

    ''' <summary>
    ''' Each accessor in this group casts target to this form. Any other type throws
    ''' InvalidCastException, and Nothing casts to Nothing, so the member read then throws
    ''' NullReferenceException.
    ''' </summary>
    Friend Shared Function GetClockNoteEndPicker(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).dtClockNoteEnd
    End Function

    Friend Shared Function GetClockNoteStartPicker(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).dtClockNoteStart
    End Function

    Friend Shared Function GetClockNotesToPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).pnlClockNotesTo
    End Function

    Friend Shared Function GetClockNoteTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).txtclocknote
    End Function

    Friend Shared Function GetCostsPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).pnlCosts
    End Function

    Friend Shared Function GetCountLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).nllblCount
    End Function

    Friend Shared Function GetEmailSubjectTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).nltxtEmailSubject
    End Function

    Friend Shared Function GetFromEmailTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).nltxtFromEmail
    End Function

    Friend Shared Function GetMainSplitter(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).scmain
    End Function

    Friend Shared Function GetMessageBodyTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).MessageBodyTextBox
    End Function

    ''' <summary>
    ''' This cast is to NewTextBox, not to the form, so target must be the text box itself; passing
    ''' the form throws InvalidCastException.
    ''' </summary>
    Friend Shared Function GetNewTextBoxText(ByVal target As Object) As Object
        Return DirectCast(target, NewTextBox).Text
    End Function

    Friend Shared Function GetNotesListView(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).lvwNotes
    End Function

    Friend Shared Function GetNotesTextBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).txtNotes
    End Function

    Friend Shared Function GetNoteToStaffRadio(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).rdNoteToStaff
    End Function

    Friend Shared Function GetReadReceiptCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).nlchkReadReceipt
    End Function

    Friend Shared Function GetSendToMobilesCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).nlchkSendTomobiles
    End Function

    ''' <summary>
    ''' target must be a clAccess, the same type IsAdminUser and IsSystemEngineerUser cast to.
    ''' </summary>
    Friend Shared Function GetUserName(ByVal target As Object) As Object
        Return DirectCast(target, clAccess).UserName
    End Function

    Friend Shared Function GetStaffGrid(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).nlGrdStaff
    End Function

    Friend Shared Function ConcatTwoStrings(ByVal first As Object, ByVal second As Object) As Object
        Return Global.App.RosterHelpers.ConcatStrings(first, second)
    End Function

    ''' <summary>
    ''' IsAdmin is called as a method here, while IsSystemEngineer below is read as a property; both
    ''' need a clAccess instance.
    ''' </summary>
    Friend Shared Function IsAdminUser(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsAdmin()
    End Function

    ''' <summary>
    ''' The cast is to the non-generic ICollection. A List(Of T) or an array qualifies, but a type
    ''' that implements only ICollection(Of T), such as HashSet(Of T), throws InvalidCastException.
    ''' </summary>
    Friend Shared Function CountRows(ByVal list As Object) As Integer
        Return DirectCast(list, ICollection).Count
    End Function

    Friend Shared Function IsSystemEngineerUser(ByVal access As Object) As Boolean
        Return DirectCast(access, Global.WelroDex.clAccess).IsSystemEngineer
    End Function

    ''' <summary>
    ''' This returns the pnlDepartments panel itself, not a filter value or a selection.
    ''' </summary>
    Friend Shared Function GetDepartmentFilter(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).pnlDepartments
    End Function

    ''' <summary>
    ''' GetFirstTabPanel gives pnlReplyTo, and GetFirstTabOptionsPanel below gives nlPnlAttach.
    ''' </summary>
    Friend Shared Function GetFirstTabPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).pnlReplyTo
    End Function

    Friend Shared Function GetFirstTabOptionsPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).nlPnlAttach
    End Function

    Friend Shared Function GetMessageCountLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).lblMsgCount
    End Function

    Friend Shared Function GetMessageLengthLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).lblMsgLen
    End Function

    Friend Shared Function GetTotalCostLabel(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).lblTotCost
    End Function

    Friend Shared Function GetSelectAllCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).nlchkSelAllorNone
    End Function

    Friend Shared Function GetRequireEmployeeConfirmCheckBox(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).chkReqEmpConfirm
    End Function

    ''' <summary>
    ''' This returns nlGrdStaff, the same grid as GetStaffGrid.
    ''' </summary>
    Friend Shared Function GetNotesGrid(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).nlGrdStaff
    End Function

    ''' <summary>
    ''' GetNotesTabs and GetViewSelector both return nssMain.
    ''' </summary>
    Friend Shared Function GetNotesTabs(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).nssMain
    End Function

    Friend Shared Function GetViewSelector(ByVal target As Object) As Object
        Return DirectCast(target, frmNewLookMessageCentre).nssMain
    End Function

    ''' <summary>
    ''' grid must be a C1FlexGrid; AutoSizeCols then widens or narrows each column to fit its
    ''' content.
    ''' </summary>
    Friend Shared Sub AutoSizeGridColumns(ByVal grid As Object)
        DirectCast(grid, C1.Win.C1FlexGrid.C1FlexGrid).AutoSizeCols()
    End Sub

    ''' <summary>
    ''' utils must be a Utils instance, and text is converted with CStr before TextStringToHTML or
    ''' ReduceTxtForSMS receives it.
    ''' </summary>
    Friend Shared Function ConvertTextToHtml(ByVal utils As Object, ByVal text As Object) As Object
        Return DirectCast(utils, Utils).TextStringToHTML(CStr(text))
    End Function

    Friend Shared Function ShortenSmsText(ByVal utils As Object, ByVal text As Object) As Object
        Return DirectCast(utils, Utils).ReduceTxtForSMS(CStr(text))
    End Function

    ''' <summary>
    ''' The staff list passes unchanged to AvailabilityForm.ConvertStaffForPrinting, which produces
    ''' the result.
    ''' </summary>
    Friend Shared Function ConvertToStaffForPrinting(ByVal staffList As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.ConvertStaffForPrinting(staffList)
    End Function

    ''' <summary>
    ''' This follows the same ICollection rule as CountRows, with the same cast behaviour.
    ''' </summary>
    Friend Shared Function CountEmailMessages(ByVal messages As Object) As Integer
        Return DirectCast(messages, ICollection).Count
    End Function

    ''' <summary>
    ''' FormatEntry returns the entry's email address and FormatEntryLabel its mobile number, both
    ''' from StaffRosterHelpers; member must be a clStaff.Entry.
    ''' </summary>
    Friend Shared Function FormatEntry(ByVal member As Object) As String
        Return RosterRules2.StaffRosterHelpers.GetEntryEmail(DirectCast(member, clStaff.Entry))
    End Function

    Friend Shared Function FormatEntryLabel(ByVal member As Object) As String
        Return RosterRules2.StaffRosterHelpers.GetMobileNo(DirectCast(member, clStaff.Entry))
    End Function

    Friend Shared Function GetPlaceholderImage() As Object
        Return My.Computer
    End Function

    ''' <summary>
    ''' fileSystem must be a FileSystemProxy such as My.Computer.FileSystem. GetFileLength then
    ''' reads Length in bytes from the returned FileInfo, which throws FileNotFoundException if the
    ''' file does not exist.
    ''' </summary>
    Friend Shared Function GetFileInfoAt(ByVal fileSystem As Object, ByVal filePath As Object) As Object
        Return DirectCast(fileSystem, Microsoft.VisualBasic.MyServices.FileSystemProxy).GetFileInfo(CStr(filePath))
    End Function

    Friend Shared Function GetFileLength(ByVal fileInfo As Object) As Long
        Return DirectCast(fileInfo, System.IO.FileInfo).Length
    End Function

    ''' <summary>
    ''' The row is indexed by column name, so the value comes from the column with that name rather
    ''' than from a position.
    ''' </summary>
    Friend Shared Function GetRowValue(ByVal row As Object, ByVal columnName As Object) As Object
        Return DirectCast(row, C1.Win.C1FlexGrid.Row)(CStr(columnName))
    End Function

    ''' <summary>
    ''' blankIsValid is handed through unchanged, so whether a blank address passes is left to
    ''' Utils.ValidEmail.
    ''' </summary>
    Friend Shared Function IsValidEmailAddress(ByVal email As Object, ByVal blankIsValid As Boolean) As Boolean
        Return Utils.ValidEmail(CStr(email), blankIsValid)
    End Function

    ''' <summary>
    ''' A staff code counts when the code is one of the site's mobile-app users read at load.
    ''' </summary>
    Private Function IsValidStaffCode(ByVal staffCode As String) As Boolean
        ' AndAlso stops before Contains when the list is Nothing. Contains is a case-sensitive
        ' linear search, so a code that differs only in letter case is rejected.
        Return _departmentList IsNot Nothing AndAlso _departmentList.Contains(staffCode)
    End Function

    ''' <summary>
    ''' sql is converted with CStr and run through the portal bridge; the result returns as Object.
    ''' </summary>
    Friend Shared Function RunSportalSql(ByVal sql As Object) As Object
        Return SportalRestAPI.restModSportal.Run_SportalSqlCmd(CStr(sql))
    End Function

    ''' <summary>
    ''' Any Control accepts this, not only text boxes, because Text is set through the Control base
    ''' class.
    ''' </summary>
    Friend Shared Sub SetTextBoxValue(ByVal target As Object, ByVal value As Object)
        DirectCast(target, Control).Text = CStr(value)
    End Sub

    ''' <summary>
    ''' The portal server that portal queries (such as the sportal_users lookup) are sent to.
    ''' </summary>
    Private ReadOnly Property DataConnection As String
        Get
            ' The server name is read from modSportal each time the property is used, so a change
            ' there shows on the next read.
            Return modSportal.WhichSportalServer
        End Get
    End Property

    ''' <summary>
    ''' Runs a portal query through the portal bridge and names the table; Nothing when the portal
    ''' gives no table back.
    ''' </summary>
    Friend Shared Function LoadDataTable(ByVal server As String, ByVal sql As String, ByVal tableName As String) As DataTable
        ' The table is fetched from the portal bridge using the sql text.
        Dim table As DataTable = SportalRestAPI.restModSportal.Get_SportalTable(sql)
        ' TableName is set only when a table came back, so a Nothing result is returned as it is.
        If table IsNot Nothing Then table.TableName = tableName
        Return table
    End Function
End Class
End Namespace
