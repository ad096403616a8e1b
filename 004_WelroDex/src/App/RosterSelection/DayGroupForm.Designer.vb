Namespace App.RosterSelection
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DayGroupForm
    Inherits ReportLibrary.DayRosterForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso _components IsNot Nothing Then
            DisposeObject(_components)
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents NewTitleBar1 As WelroDex.NewTitleBar
    Friend WithEvents nlgrpList As GroupBox
    Friend WithEvents nlChkcopyNames As WelroDex.NewCheckBox
    Friend WithEvents nlgrpDays As GroupBox
    Friend WithEvents nlbtnClearAll As WelroDex.NewButton
    Friend WithEvents nlbtnSelectAll As WelroDex.NewButton
    Friend WithEvents DayCheck13 As WelroDex.NewCheckBox
    Friend WithEvents DayCheck12 As WelroDex.NewCheckBox
    Friend WithEvents DayCheck11 As WelroDex.NewCheckBox
    Friend WithEvents DayCheck10 As WelroDex.NewCheckBox
    Friend WithEvents DayCheck9 As WelroDex.NewCheckBox
    Friend WithEvents DayCheck8 As WelroDex.NewCheckBox
    Friend WithEvents DayCheck7 As WelroDex.NewCheckBox
    Friend WithEvents DayCheck6 As WelroDex.NewCheckBox
    Friend WithEvents DayCheck5 As WelroDex.NewCheckBox
    Friend WithEvents DayCheck4 As WelroDex.NewCheckBox
    Friend WithEvents DayCheck3 As WelroDex.NewCheckBox
    Friend WithEvents DayCheck2 As WelroDex.NewCheckBox
    Friend WithEvents DayCheck1 As WelroDex.NewCheckBox
    Friend WithEvents DayCheck0 As WelroDex.NewCheckBox
    Friend WithEvents nlcboDept As WelroDex.NewCombo
    Friend WithEvents nllbDept As Label
    Friend WithEvents OkButton As WelroDex.NewButton
    Friend WithEvents nlbtnCancel As WelroDex.NewButton
    Friend WithEvents nllstrosters As System.Windows.Forms.ListBox
End Class
End Namespace
