' Designer-side partial of a sales settings form that inherits frmSalesSettings and declares its
' extra controls: a group check, store, client and secret text boxes with labels, and a panel with
' a venue text box. Disposal frees the designer component container before the base form, and two
' shared helpers fetch message text by numeric id and skin a form.
Namespace WelroDex
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmNewLookSalesSettings
    Inherits WelroDex.frmSalesSettings

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes sure the base form is disposed even if disposing the container throws.
        Try
            If disposing Then
                If Not (_components Is Nothing) Then
                    _components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents nckEnableAPI As WelroDex.NewGroupCheck
    Friend WithEvents ntbStoreID As WelroDex.NewTextBox
    Friend WithEvents nlblStoreID As WelroDex.NewLabel
    Friend WithEvents nlpnlDoshii As System.Windows.Forms.Panel
    Friend WithEvents nltxtVenueID As WelroDex.NewTextBox
    Friend WithEvents ntbClientID As WelroDex.NewTextBox
    Friend WithEvents nlblClientID As WelroDex.NewLabel
    Friend WithEvents ntbClientSecret As WelroDex.NewTextBox
    Friend WithEvents nlblClientSecret As WelroDex.NewLabel

    Private Shared _activeInstance As frmNewLookSalesSettings

    ''' <summary>
    ''' Returns the text as Object, so callers must convert it themselves.
    ''' </summary>
    Friend Shared Function LookupByCode(ByVal id As Integer) As Object
        Return Global.StringTable.StringTable.GetMessageText(id)
    End Function

    Friend Shared Sub ApplyControlStyle(ByVal form As Object)
        ' DirectCast throws InvalidCastException when the argument is not a Form.
        Helpers2.SkinModule.SkinFormAndFitScreen(DirectCast(form, Form), False)
    End Sub
End Class
End Namespace
