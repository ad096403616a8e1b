Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class RetroRoster
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Days per roster cycle: 14 when the fortnightly setting is on, otherwise 7. This initializer
    ''' runs when the form is constructed, before InitializeComponent, so that setting must already
    ''' be readable then.
    ''' </summary>
    Private _cycleLength As Integer = CInt(IIf(_comodFiles.GarviDex.FortnightlyRoster, 14, 7))
    Private _isInitialized As Boolean = True
    Private ghost As C1.Win.C1FlexGrid.C1FlexGrid
    Private _shiftHelper As RetroRoster.clGShifthelper = New RetroRoster.clGShifthelper
    Private Shared _defaultInstance As RetroRoster

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is always disposed, even if disposing the
        ' components throws.
        Try
            ' Components are released only on an explicit Dispose call, and only if the container
            ' was ever created.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Friend Shared Function AddComboItem(ByVal target As Object, ByVal item As Object) As Integer
        Return Global.WelroDex.frmSMSSend.AddComboItem(target, item)
    End Function

    Friend Shared Sub ClearComboItems(ByVal target As Object)
        Global.WelroDex.frmSMSSend.ClearComboItems(target)
    End Sub

    Friend Shared Function ColorFromArgb(ByVal a As Integer) As Color
        Return Global.RosterPrinting2.RosterPrintHelper.ColorFromArgb(a)
    End Function

    Friend Shared Function ConcatStrings(ByVal first As Object, ByVal second As Object) As Object
        Return Global.App.RosterHelpers.ConcatStrings(first, second)
    End Function

    Friend Shared Function ConvertToText(ByVal value As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.ConvertToText(value)
    End Function

    Friend Shared Function GetComboItems(ByVal target As Object) As Object
        Return Global.WelroDex.frmLorvoNoConfig.GetComboItems(target)
    End Function

    Friend Shared Function GetGridStyles(ByVal grid As Object) As Object
        Return Global.Availability.Dialogs.AvailabilityForm.GetGridStyles(grid)
    End Function

    Friend Shared Sub SetCellValue(ByVal grid As Object, ByVal row As Integer, ByVal col As Integer, ByVal value As Object)
        Global.WelroDex.clsGenericAccrImport.SetCellValue(grid, row, col, value)
    End Sub

    Friend Shared Function StartsWithText(ByVal a As Object, ByVal b As Object) As Boolean
        Return Global.WelroDex.RosterStripAPIv1_0.StartsWithText(a, b)
    End Function

    Friend Shared Function GetContextMenu(ByVal target As Object) As Object
        Return DirectCast(target, Control).ContextMenu
    End Function

    Friend Shared Function GetDeptsMenu(ByVal target As Object) As Object
        Return DirectCast(target, RetroRoster).mnuDepts
    End Function

    Friend Shared Function GetDropDownItems(ByVal target As Object) As Object
        Return DirectCast(target, ToolStripDropDownItem).DropDownItems
    End Function

    Friend Shared Function GetLegendGrid(ByVal target As Object) As Object
        Return DirectCast(target, RetroRoster).grdLegend
    End Function

    Friend Shared Function GetRolesMenu(ByVal target As Object) As Object
        Return DirectCast(target, RetroRoster).mnuRoles
    End Function

    Friend Shared Function GetRosterCombo(ByVal target As Object) As Object
        Return DirectCast(target, RetroRoster).cmbroster
    End Function

    Friend Shared Function GetRowUserData(ByVal target As Object) As Object
        Return DirectCast(target, C1.Win.C1FlexGrid.RowCol).UserData
    End Function

    Friend Shared Function GetWeek1Grid(ByVal target As Object) As Object
        Return DirectCast(target, RetroRoster).grdWeek1
    End Function

    Friend Shared Sub SetCellBackColor(ByVal target As Object, ByVal value As Color)
        DirectCast(target, C1.Win.C1FlexGrid.CellStyle).BackColor = value
    End Sub

    Friend Shared Sub SetCellForeColor(ByVal target As Object, ByVal value As Color)
        DirectCast(target, C1.Win.C1FlexGrid.CellStyle).ForeColor = value
    End Sub

    Friend Shared Sub SetCellTextAlign(ByVal target As Object, ByVal value As C1.Win.C1FlexGrid.TextAlignEnum)
        DirectCast(target, C1.Win.C1FlexGrid.CellStyle).TextAlign = value
    End Sub

    Friend Shared Sub SetToolStripBackColor(ByVal target As Object, ByVal value As Color)
        DirectCast(target, ToolStripItem).BackColor = value
    End Sub

    Friend Shared Sub SetToolStripForeColor(ByVal target As Object, ByVal value As Color)
        DirectCast(target, ToolStripItem).ForeColor = value
    End Sub

    Friend Shared Sub SetToolStripItemName(ByVal target As Object, ByVal value As Object)
        DirectCast(target, ToolStripItem).Name = DirectCast(value, String)
    End Sub

    Friend Shared Function GetRows(ByVal target As Object) As Object
        Return DirectCast(target, C1.Win.C1FlexGrid.C1FlexGrid).Rows
    End Function

    Friend Shared Sub SetFixedRows(ByVal rows As Object, ByVal value As Integer)
        DirectCast(rows, C1.Win.C1FlexGrid.RowCollection).Fixed = value
    End Sub
End Class

End Namespace
