' Declares the controls, state fields and events of a report wizard form, and adds a set of shared
' helpers that take their target as Object. Each helper casts the target with DirectCast to a
' known type (the form, a FlexGrid, clAccess, clReportInfo, clGRidActions) and then returns one
' member or calls one method. This lets callers that hold only an Object reach form panels, grid
' settings and access rules. Message text comes from the shared StringTable, and SQL text goes to
' the Sportal REST module. The hide-sites timer is created on first request and tied to the form's
' component container, so the form's Dispose also disposes it.
Imports System.Drawing.Imaging
Imports Microsoft.Win32
Imports System.Security.Permissions
Imports System.Threading

Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmRGBaseReport
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Because these fields are WithEvents, assigning a new control to one unhooks the
    ''' Handles-clause handlers from the old control and hooks them to the new one.
    ''' </summary>
    Friend WithEvents InstructionsPanel As System.Windows.Forms.Panel
    Friend WithEvents InstructionsLabel As System.Windows.Forms.Label
    Friend WithEvents ButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents FinishedButton As System.Windows.Forms.Button
    Friend WithEvents NextButton As System.Windows.Forms.Button
    Friend WithEvents PreviousButton As System.Windows.Forms.Button
    Friend WithEvents StartButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents ReportPanel As System.Windows.Forms.Panel
    Friend WithEvents ReportTabControl As C1.Win.C1Command.C1DockingTab
    Friend WithEvents StatusPanel As System.Windows.Forms.Panel
    Friend WithEvents ProgressLabel As System.Windows.Forms.Label
    Friend WithEvents ReportProgressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents ReportIdLabel As System.Windows.Forms.Label
    Friend WithEvents RecordCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents ReportSplitContainer As System.Windows.Forms.SplitContainer
    ' Repeats the designer field _ReportGroup (frmRGBaseReport.Designer.vb), the copy that is built.
#If False Then
    Friend WithEvents ReportGroupControl As FlexGroupControl
#End If
    Friend WithEvents ToolTips As System.Windows.Forms.ToolTip
    Friend WithEvents SaveCustomButton As System.Windows.Forms.Button
    Friend WithEvents CustomReportsComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents CustomFormattingLabel As System.Windows.Forms.Label
    Friend WithEvents RemoveCustomButton As System.Windows.Forms.Button
    Friend WithEvents ReportContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TotalMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AverageMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HideMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PageBreakMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExtraButton As System.Windows.Forms.Button
    Friend WithEvents PageBreakLabel As System.Windows.Forms.Label
    Friend WithEvents PageBreaksPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents ContentPanel As System.Windows.Forms.Panel
    Friend WithEvents TotalsBottomRadio As System.Windows.Forms.RadioButton
    Friend WithEvents ReportTabPage As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents GroupsContextMenu As System.Windows.Forms.ContextMenuStrip
    ' Repeats btnCustomisation (frmRGBaseReport.2.Designer.vb), the copy that is built.
#If False Then
    Friend WithEvents CustomisationButton As System.Windows.Forms.ToolStripButton
#End If
    Friend WithEvents StartPanel As System.Windows.Forms.Panel
    Friend WithEvents FinishedPanel As System.Windows.Forms.Panel
    Friend WithEvents PrintPanel As System.Windows.Forms.Panel
    Friend WithEvents CloseButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents ShrinkToFitCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents LandscapeCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents ShareWithOthersCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents PrintPreviewButton As System.Windows.Forms.Button
    Friend WithEvents PrintButton As System.Windows.Forms.Button
    Friend WithEvents ExportButton As System.Windows.Forms.Button
    Friend WithEvents CustomisationToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents GridTotalPanel As System.Windows.Forms.Panel
    Friend WithEvents TotalRowsLabel As System.Windows.Forms.Label
    Friend WithEvents RowCountCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents CountLabel As System.Windows.Forms.Label
    Friend WithEvents SumLabel As System.Windows.Forms.Label
    Friend WithEvents AverageCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents SumCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents CountCaptionLabel As System.Windows.Forms.Label
    Friend WithEvents CopySelectionMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopySelectionWithHeadingsMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UnhideMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SaveValuesCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents SaveRunTimeSettingsCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents UseDefaultSelectionsButton As System.Windows.Forms.Button
    Friend WithEvents HideSitesTimer As System.Windows.Forms.Timer
    ''' <summary>
    ''' The New-prefixed panels and controls form a second set next to the older ones above, using
    ''' the custom NewButton and NewCheckBox types instead of the standard Button and CheckBox.
    ''' </summary>
    Friend WithEvents NewButtonsPanel As System.Windows.Forms.Panel
    Friend WithEvents NewGridTotalPanel As System.Windows.Forms.Panel
    Friend WithEvents NewStartPanel As System.Windows.Forms.Panel
    Friend WithEvents NewPreviousButton As NewButton
    Friend WithEvents NewStartButton As NewButton
    Friend WithEvents NewFinishedButton As NewButton
    Friend WithEvents NewNextButton As NewButton
    Friend WithEvents NewPrintPanel As System.Windows.Forms.Panel
    Friend WithEvents NewPrintPreviewButton As NewButton
    Friend WithEvents NewExportButton As NewButton
    Friend WithEvents NewLandscapeCheckBox As NewCheckBox
    Friend WithEvents NewCloseButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents NewUseDefaultSelectionsButton As NewButton
    Friend WithEvents FreezeColumnMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ClearFrozenColumnsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DeptRestrictionsLabel As System.Windows.Forms.ToolStripLabel

    ''' <summary>
    ''' PendingState, SelectedCustomReport and SelectedGroup are typed Object, so member access on
    ''' them is late-bound and any value can be stored.
    ''' </summary>
    Private PendingState As Object
    ''' <summary>
    ''' GridActions is Friend so other types in the assembly can reach it, for example to pass it to
    ''' ResetColumns.
    ''' </summary>
    Friend GridActions As clGRidActions
    Private ReportData As DataTable
    Private SelectedCustomReport As Object
    Private SelectedGroup As Object

    ''' <summary>
    ''' Handlers attach to these events from outside, and each handler's signature is fixed by its
    ''' named delegate type.
    ''' </summary>
    Public Event GridLoaded As GridLoadedEventHandler
    Public Event ReportReady As ReportReadyEventHandler
    Public Event TabSelectionChanged As TabSelectionChangedEventHandler
    ''' <summary>
    ''' Defaults to False until some code sets it, and ReportTitle2 starts as Nothing.
    ''' </summary>
    Private IsFormattingApplied As Boolean
    Private ReportTitle2 As String

#Region "Constructors and Destructors"

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form releases its handle and child controls even
        ' if disposing the container throws. When disposing is False, the container is left alone.
        Try
            If disposing Then
                If _components IsNot Nothing Then
                    _components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Returns the StringTable text for a numeric id. It is identical to _moStrings, and both
    ''' return Object, so callers work with the result late-bound.
    ''' </summary>
    Friend Shared Function ResolveObjectByIndex(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Function _moStrings(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    ''' <summary>
    ''' Hands the SQL text unchanged to the Sportal REST module and returns that module's string
    ''' result as is.
    ''' </summary>
    Friend Shared Function Run_DramerexSqlCmd(ByVal SqlT As String) As String
        Return Global.WelroDex.SportalRestAPI.restModSportal.Run_SportalSqlCmd(SqlT)
    End Function

    ''' <summary>
    ''' Like the accessors below, this one uses DirectCast. A target of another type throws
    ''' InvalidCastException, and a target of Nothing throws NullReferenceException when the member
    ''' is read.
    ''' </summary>
    Friend Shared Function GetAllowMerging(ByVal target As Object) As C1.Win.C1FlexGrid.AllowMergingEnum
        Return DirectCast(target, C1.Win.C1FlexGrid.C1FlexGrid).AllowMerging
    End Function

    ''' <summary>
    ''' These accessors return the designer's fields (pnlButtons, pnlFinished, pnlPrint,
    ''' chkLandscape and so on) typed as Object, for callers that hold the form only as Object.
    ''' </summary>
    Friend Shared Function GetButtonsPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmRGBaseReport).pnlButtons
    End Function

    Friend Shared Function GetDeptRestrictionsItem(ByVal target As Object) As Object
        Return DirectCast(target, frmRGBaseReport).tslDeptRestrictions
    End Function

    Friend Shared Function GetFinishedPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmRGBaseReport).pnlFinished
    End Function

    ''' <summary>
    ''' The target must be a FlexGroupControl rather than the form itself.
    ''' </summary>
    Friend Shared Function GetGroupGrid(ByVal target As Object) As Object
        Return DirectCast(target, FlexGroupControl).GroupGrid
    End Function

    Friend Shared Function GetLandscapeCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmRGBaseReport).chkLandscape
    End Function

    Friend Shared Function GetPrintPanel(ByVal target As Object) As Object
        Return DirectCast(target, frmRGBaseReport).pnlPrint
    End Function

    Friend Shared Function GetReportTab(ByVal target As Object) As Object
        Return DirectCast(target, frmRGBaseReport).ReportTab
    End Function

    Friend Shared Function GetShrinkToFitCheck(ByVal target As Object) As Object
        Return DirectCast(target, frmRGBaseReport).chkShrinkToFit
    End Function

    Friend Shared Function GetTabControl(ByVal target As Object) As Object
        Return DirectCast(target, frmRGBaseReport).C1TabControl
    End Function

    ''' <summary>
    ''' Reads the RestrictDepartments flag from a clAccess instance. AreAllDepartmentsAccessible
    ''' below asks the same object a separate question by calling a method.
    ''' </summary>
    Friend Shared Function IsRestrictDepartments(ByVal target As Object) As Boolean
        Return DirectCast(target, clAccess).RestrictDepartments
    End Function

    ''' <summary>
    ''' Later calls return the same timer. Creating it with _components adds it to that container,
    ''' so Dispose(True) disposes it along with the container.
    ''' </summary>
    Friend Function GetHideSitesTimer() As Windows.Forms.Timer
        ' The designer declares the timer but makes none.
        If tmrHideSites Is Nothing Then tmrHideSites = New Windows.Forms.Timer(_components)
        Return tmrHideSites
    End Function

    ''' <summary>
    ''' Read-only, so callers can use the group control but cannot replace the _ReportGroup field.
    ''' </summary>
    Friend ReadOnly Property ReportGroupControl As FlexGroupControl
        Get
            Return _ReportGroup
        End Get
    End Property

    ''' <summary>
    ''' Read-only access to the built btnCustomisation field, under the name of the excluded
    ''' declaration above.
    ''' </summary>
    Friend ReadOnly Property CustomisationButton As ToolStripButton
        Get
            Return btnCustomisation
        End Get
    End Property

    ''' <summary>
    ''' The report's message ids have no text table here: the id itself is the message.
    ''' </summary>
    Private Shared Function Translate(ByVal MessageId As String) As String
        Return MessageId
    End Function

    ''' <summary>
    ''' SystemColors.Control follows the user's Windows colour scheme, so the split panel matches
    ''' standard control backgrounds instead of a fixed colour.
    ''' </summary>
    Friend Shared Function GetSplitPanelBackColour() As Color
        Return SystemColors.Control
    End Function

    ''' <summary>
    ''' The colour a tool strip button's image treats as transparent: the designer's default.
    ''' </summary>
    Friend Shared Function GetImageTransparentColour() As Color
        Return Color.Magenta
    End Function

    ''' <summary>
    ''' Drops the reference that was passed in.
    ''' </summary>
    Friend Shared Sub ReleaseObject(ByRef target As Object)
        ' Because target is ByRef, the caller's own variable becomes Nothing. The object itself is
        ' not disposed, and other references to it keep it alive.
        target = Nothing
    End Sub

    Friend Shared Sub ResetGridVisualStyle(ByVal target As Object)
        ' Clears the grid's visual style back to the C1FlexGrid default.
        DirectCast(target, C1.Win.C1FlexGrid.C1FlexGrid).ResetVisualStyle()
    End Sub

    Friend Sub ApplyControlHelper(ByVal target As Object)
        ' This is an instance member because it calls NewLookControl on this form. A target that
        ' is not a Control throws InvalidCastException.
        NewLookControl(DirectCast(target, Control))
    End Sub

    Friend Shared Function AreAllDepartmentsAccessible(ByVal target As Object) As Boolean
        Return DirectCast(target, clAccess).AllDepartmentsAccessible()
    End Function

    Friend Shared Sub AddWizardStep(ByVal target As Object, ByVal value As Object)
        ' Both casts run before Add, so if either argument has the wrong type, the call throws and
        ' no step is added.
        DirectCast(target, clReportInfo).WizardSteps.Add(DirectCast(value, clReportInfo.clWizardStep))
    End Sub

    Friend Shared Function GetTypeName(ByVal target As Object) As String
        ' Returns the runtime type's short name without its namespace. For example, a
        ' frmRGBaseReport instance gives "frmRGBaseReport", and a target of Nothing throws
        ' NullReferenceException.
        Return target.GetType().Name
    End Function

    Friend Shared Sub ResetColumns(ByVal target As Object)
        ' The target must be a clGRidActions instance, such as the form's GridActions field.
        DirectCast(target, clGRidActions).ResetCols()
    End Sub
End Class

End Namespace
