' Declares the designer half of a partial Windows Forms dialog for printing rosters: the buttons,
' check boxes, radio buttons, panels and print and folder dialogs it uses, plus private fields for
' print data, paging, layout flags and references to a roster API control and a parent form.
' Dispose releases the designer container before passing control to the base form. Shared helpers
' take an Object, cast it to one known control or form type and return a single member, so callers
' can reach that member without typing the target themselves. Two others forward a string-table
' lookup and a permission check, and GetPrinter supplies a printer image from application
' resources.
Imports C1.C1Report
Imports System.ComponentModel
Imports WelroDex
Imports WelroDex.modEnums

Namespace RosterPrinting
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Friend Class RosterPrintForm
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses in the class bind to these controls, and assigning a new
    ''' instance to a field moves those handlers to it.
    ''' </summary>
    Friend WithEvents PrintButton As System.Windows.Forms.Button
    Friend WithEvents PreviewButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents ExportButton As System.Windows.Forms.Button
    Friend WithEvents PageSetupButton As System.Windows.Forms.Button
    Friend WithEvents PrintJob As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintOptionsDialog As System.Windows.Forms.PrintDialog
    Friend WithEvents FolderDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents PrintColoursCheck As System.Windows.Forms.CheckBox
    Friend WithEvents ScreenPrintButton As System.Windows.Forms.Button
    Friend WithEvents SelectAllCheck As System.Windows.Forms.CheckBox
    Friend WithEvents DepartmentsList As System.Windows.Forms.CheckedListBox
    Friend WithEvents PrintNamesCheck As System.Windows.Forms.CheckBox
    Friend WithEvents DepartmentPerPageCheck As System.Windows.Forms.CheckBox
    Friend WithEvents CompactRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ManagementRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ShowTimesRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ShowHoursRadio As System.Windows.Forms.RadioButton
    Friend WithEvents DeptsPanel As System.Windows.Forms.Panel
    Friend WithEvents FiltersPanel As System.Windows.Forms.Panel
    Friend WithEvents StandardPanel As System.Windows.Forms.Panel
    Friend WithEvents ManagementPanel As System.Windows.Forms.Panel
    Friend WithEvents CompactPanel As System.Windows.Forms.Panel
    Friend WithEvents HiddenNamesPanel As System.Windows.Forms.Panel
    Friend WithEvents SeparateDeptsPanel As System.Windows.Forms.Panel
    Friend WithEvents ColoursPanel As System.Windows.Forms.Panel
    Friend WithEvents PrintByEmployeeButton As System.Windows.Forms.Button

    'Variables made available throughout the form
    Private PrintData As clPrintData
    ''' <summary>
    ''' Underscore-prefixed names sit beside unprefixed ones of the same kind, so the prefix marks
    ''' no difference in scope or use here.
    ''' </summary>
    Private _rosterPrinter As clPrint
    Private TitleText As String
    Private FileName As String
    Private _currentPage As Integer
    Private ExportPath As String
    Private _subTitle As String

    Private _landscape As Boolean
    Private IsColourPrint As Boolean
    Private _needsScroll As Boolean
    Private IsCompact As Boolean
    Private _isFixed As Boolean

    Private _originalPrintData As clPrintData
    Private PrintDataNext As clPrintData
    Private PrintDataPrevious As clPrintData

    Private PageCount As Integer
    Private PrintArea As RectangleF

    Private RosterApi As uctRosterAPIv2_0
    Private PendingState As Object

    ''' <summary>
    ''' Shadows hides the inherited ParentForm property, so inside this class the name reaches this
    ''' private field rather than the control's real parent.
    ''' </summary>
    Private Shadows ParentForm As Form

    Private PrintSettings As ExportHandler
    Private PreviewState As PageChangedHandler

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if disposing the container throws.
        Try
            ' The container is released only on explicit disposal; when disposing is False no
            ' managed objects are touched.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Friend Shared Function GetResourceString(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' The access object is passed through unchanged, so its type is whatever the other form's
    ''' check expects.
    ''' </summary>
    Friend Shared Function IsActionAllowed(ByVal access As Object, ByVal Action As enumUserPerm) As Boolean
        Return Global.WelroDex.frmRGMultiSiteTimeSheet.IsActionAllowed(access, Action)
    End Function

    ''' <summary>
    ''' Each cast helper throws InvalidCastException if the target is another type, and
    ''' NullReferenceException when reading the member if the target is Nothing.
    ''' </summary>
    Friend Shared Function GetCommandsGroup(ByVal target As Object) As Object
        Return DirectCast(target, uctRosterAPIv2_0).grpCommands
    End Function

    Friend Shared Function GetCostLabel(ByVal target As Object) As Object
        Return DirectCast(target, RosterForms2.RosterEditor).nlbCost
    End Function

    Friend Shared Function GetLabelText(ByVal target As Object) As Object
        Return DirectCast(target, Label).Text
    End Function

    ''' <summary>
    ''' Works on any RosterPrintForm instance passed in, not only the one the call comes from.
    ''' </summary>
    Friend Shared Function GetPrintColoursCheck(ByVal target As Object) As Object
        Return DirectCast(target, RosterPrintForm).PrintColoursCheck
    End Function

    Friend Shared Function GetRosterPanel(ByVal target As Object) As Object
        Return DirectCast(target, RosterForms2.RosterEditor).pnlRoster
    End Function

    ''' <summary>
    ''' Returns Integer instead of Object, so callers get the index without unboxing it.
    ''' </summary>
    Friend Shared Function GetSelectedIndex(ByVal target As Object) As Integer
        Return DirectCast(target, ClientControls.ButtonListPanel).SelectedIndex
    End Function

    ''' <summary>
    ''' An instance method, although it reads no form state.
    ''' </summary>
    Friend Function GetPrinter() As Image
        Return AppResources.ImageResources.Printer
    End Function
End Class
End Namespace
