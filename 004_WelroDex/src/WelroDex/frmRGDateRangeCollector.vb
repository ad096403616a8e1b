' Lets the user pick a start and end date, copying both picker values into the public Startdate
' and EndDate fields on load, on any change and whenever the range is checked.
Namespace WelroDex
Public Class frmRGDateRangeCollector
    Public Startdate As Date
    Public EndDate As Date



    Public Sub New(EnableButtons As Boolean)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Not EnableButtons Then
            pnlButtons.Visible = False
            ' Shrinks the form by the hidden panel's height so no empty gap remains.
            Me.Height = Me.Height - pnlButtons.Height
        End If

    End Sub

    Public Function DateRangeIsValid() As Boolean
        Startdate = dtpStart.Value
        EndDate = dtpEnd.Value
        ' Equal dates count as valid; only a start later than the end returns False.
        Return Date.Compare(dtpStart.Value, dtpEnd.Value) <= 0
    End Function

    Private Sub dtpStart_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dtpStart.ValueChanged, dtpEnd.ValueChanged
        Startdate = dtpStart.Value
        EndDate = dtpEnd.Value
    End Sub

    Private Sub frmRGDateRangeCollector_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Startdate = dtpStart.Value
        EndDate = dtpEnd.Value
    End Sub
End Class
End Namespace
