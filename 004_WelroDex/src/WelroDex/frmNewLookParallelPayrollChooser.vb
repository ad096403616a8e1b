' A dialog form that, after designer setup, swaps its cancel and two settings buttons for themed
' counterparts, can label the two settings buttons with payroll format names, and paints the form
' and its title bar with the rebrand background colour.
Namespace WelroDex
Public Class frmNewLookParallelPayrollChooser

#Region "Properties"


#End Region

#Region "Constructor"
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)
        AppSettings.ControlHelpers.ReplaceControl(btnMYOBSettings, nbtMYOBSettings)
        AppSettings.ControlHelpers.ReplaceControl(btnParallelMYOBSettings, nbtParalleMYOBSettings)

        Me.UpdateBrandTheme()

    End Sub

    ''' <summary>
    ''' Sets the captions on nbtMYOBSettings and nbtParalleMYOBSettings before the ReplaceControl
    ''' calls, so the names are already in place when these buttons are swapped in.
    ''' </summary>
    Public Sub New(PayrollFormatName As String, ParallelPayrollFormatName As String)
        ' This call is required by the designer.
        InitializeComponent()

        nbtMYOBSettings.Text = PayrollFormatName

        nbtParalleMYOBSettings.Text = ParallelPayrollFormatName

        AppSettings.ControlHelpers.ReplaceControl(btnCancel, nbtCancel)
        AppSettings.ControlHelpers.ReplaceControl(btnMYOBSettings, nbtMYOBSettings)
        AppSettings.ControlHelpers.ReplaceControl(btnParallelMYOBSettings, nbtParalleMYOBSettings)

        Me.UpdateBrandTheme()

    End Sub

#End Region

#Region "Functions"

    ''' <summary>
    ''' Both constructors call this last, after the button swaps.
    ''' </summary>
    Public Sub UpdateBrandTheme()

        BackColor = NewLook.Colours.modNewLookColours.REBRAND_BG

        NewTitleBar1.BackColor = NewLook.Colours.modNewLookColours.REBRAND_BG

    End Sub

#End Region



End Class
End Namespace
