Namespace WelroDex
Partial Public Class frmAvailability
    Inherits System.Windows.Forms.Form
    Implements Availability.Dialogs.AvailabilityForm.ILeaveView

    Private _accessibleDepartments As New List(Of String)
    Private _slotCounts(139) As Integer
    Private _dayEntries(139) As List(Of String)
    Private _filterItems As New List(Of String)
    Private _isInitialized As Boolean = False
    Private _availabilityDate As DateTime = Now.AddMonths(-13)

    Public Sub New(ByVal stfUse As clStaff)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _currentStaff = _comodMain.Clone(Of clStaff)(stfUse)

    End Sub

End Class
End Namespace
