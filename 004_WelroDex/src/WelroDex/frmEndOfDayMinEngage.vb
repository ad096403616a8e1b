' Shows a dialog listing each entry's name, minimum and actual engagement, and reports through
' retContinue whether the user chose Ignore (True) or closed it any other way (False).
Namespace WelroDex
Public Class frmEndOfDayMinEngage

#Region " Class - Exception "

    Public Class [Exception]

#Region " Declarations "

        Public MinEngage As Single
        Public ActEngage As Single
        Public Name As String

#End Region '/ Declarations

    End Class

#End Region '/ Class - Exception

#Region " Declarations "

    ''' <summary>
    ''' Stays False unless Ignore is clicked, so Cancel or closing the window both leave it False;
    ''' callers read it after the dialog closes.
    ''' </summary>
    Public retContinue As Boolean = False

#End Region '/ Declarations

#Region " Class Methods "

    Public Sub New(ByVal List As List(Of [Exception]))
        Call InitializeComponent()

        Dim item As ListViewItem

        For i As Integer = 0 To List.Count - 1
            item = Me.lvwMain.Items.Add(List(i).Name)

            ' Sub-items follow the name in the order minimum, then actual, each formatted with
            ' thousands separators and two decimals, e.g. 1234.5 becomes 1,234.50 and 0 becomes
            ' 0.00.
            item.SubItems.Add(Format(List(i).MinEngage, "###,##0.00"))
            item.SubItems.Add(Format(List(i).ActEngage, "###,##0.00"))
        Next i
    End Sub

#End Region '/ Class Methods

#Region " Control Events "

    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub

    Private Sub btnIgnore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnIgnore.Click
        Me.retContinue = True
        Me.Close()
    End Sub

#End Region '/ Control Events

#Region " Form Events "

    Private Sub frmEndOfDayMinEngage_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Helpers2.SkinModule.SkinFormAndFitScreen(Me, True)
    End Sub

#End Region '/ Form Events

End Class
End Namespace
