Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmRGSiteListSelection
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' When disposing is False the call comes from the finalizer, so the component
            ' container is left alone; other managed objects may already have been finalized by
            ' then.
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            ' This sits in Finally so the base form still releases its window handle and controls
            ' even if disposing the component container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer

    ''' <summary>
    ''' RaiseEvent on these events does nothing when no handler is attached, so raising them before
    ''' anyone subscribes is harmless.
    ''' </summary>
    Public Event GridSelectionChanged As GridSelectionChangedEventHandler
    Public Event GridLoaded As GridLoadedEventHandler

    Private _defaultCellStyle As C1.Win.C1FlexGrid.CellStyle
    Private SubmittedCellStyle As C1.Win.C1FlexGrid.CellStyle
    Private ProcessedCellStyle As C1.Win.C1FlexGrid.CellStyle

End Class
End Namespace
