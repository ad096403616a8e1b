Namespace WelroDex
Partial Public Class frmNewLookMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Which staff a location under a central payroll bureau works with, as chosen in the options
    ''' combo: those paid through the bureau's payroll, or the non-payroll staff.
    ''' </summary>
    Private Enum DeptMode
        None
        Payroll
        NonPayroll
    End Enum

    Private Class OptionItem
        ''' <summary>
        ''' List controls call ToString, so DisplayName is what users see.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return DisplayName
        End Function

        Public Code As String
        Public DisplayName As String
        Public Key As String

        Public Sub New(ByVal code As String, ByVal displayName As String, ByVal key As String)
            Me.Code = code
            Me.DisplayName = displayName
            Me.Key = key
        End Sub


    End Class

    ''' <summary>
    ''' Orders the bureau's site options by the name users see.
    ''' </summary>
    Private NotInheritable Class DisplayNameComparer
        Public Shared ReadOnly [Default] As New DisplayNameComparer

        Public Function CompareByDisplayName(ByVal x As OptionItem, ByVal y As OptionItem) As Integer
            Return String.Compare(x.DisplayName, y.DisplayName, StringComparison.CurrentCultureIgnoreCase)
        End Function
    End Class

    ''' <summary>
    ''' Redraws the main window and the roster on it in the current colour mode, as a change of
    ''' AAA mode on this window does; the general settings call it after their own change.
    ''' </summary>
    Public Sub RefreshRoster()
        Using frmWait As New AppSettings.ControlHelpers.WaitingOverlay(Me)
            UpdateBrandTheme()
            Me.Refresh()
        End Using
    End Sub

    Friend Shared Sub AddControl(ByVal controls As Object, ByVal control As Object)
        DirectCast(controls, Control.ControlCollection).Add(DirectCast(control, Control))
    End Sub

    Friend Shared Sub SaveLocalOptions(ByVal form As Object)
        _comodSerialise.WriteLocOpts(DirectCast(form, Form))
    End Sub

    Friend Shared Sub ShowContextMenu(ByVal menu As Object, ByVal control As Object, ByVal position As Point, ByVal alignment As LeftRightAlignment)
        DirectCast(menu, ContextMenu).Show(DirectCast(control, Control), position, alignment)
    End Sub

End Class
End Namespace
