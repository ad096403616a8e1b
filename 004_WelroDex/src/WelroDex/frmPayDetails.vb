' Shows the caller's pay categories in a two-column list view, ID then name, and lets the user
' narrow them by typing. Load fills the list once. Each text change rebuilds it from the full
' list, matching case-insensitively on ID or name depending on the radio button. Double-clicking
' copies the selected row.
Option Explicit On
Imports System.Windows.Forms
Namespace WelroDex
Partial Public Class frmPayDetails
    Inherits Form

#Region "Form handling Functions"

#Region "Constructor - Destructor"

    ''' <summary>
    ''' Every refresh reads this list, so the constructor must set it before Load fires.
    ''' </summary>
    Private PayCats As List(Of Xero.modXero.clsPayCat)
    Public Sub New(ByVal PayCats As List(Of Xero.modXero.clsPayCat))

        ' This call is required by the designer.
        InitializeComponent()

        Me.PayCats = PayCats
        ' Add any initialization after the InitializeComponent() call.
    End Sub

#End Region

    Private Sub Close_Form(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
#End Region

    Private Sub PayCats_Form_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim i As Integer
        For i = 0 To PayCats.Count - 1
            lvwPayCats.Items.Add(PayCats(i).ID).SubItems.Add(PayCats(i).Name)
        Next
    End Sub

    Private Sub txtFilter_TextChanged(sender As Object, e As EventArgs) Handles txtFilter.TextChanged
        Dim i As Integer
        ' Clearing first means each keystroke filters the full list again, not just the rows
        ' already shown.
        lvwPayCats.Items.Clear()
        If txtFilter.Text = "" Then
            For i = 0 To PayCats.Count - 1
                lvwPayCats.Items.Add(PayCats(i).ID).SubItems.Add(PayCats(i).Name)
            Next i
        Else
            If radFilterID.Checked = True Then
                For i = 0 To PayCats.Count - 1
                    ' Both sides are uppercased, so filter "ab" matches ID "XAB1".
                    If PayCats(i).ID.ToUpper.Contains(txtFilter.Text.ToUpper) Then
                        lvwPayCats.Items.Add(PayCats(i).ID).SubItems.Add(PayCats(i).Name)
                    End If
                Next
            Else
                ' When the ID radio button is not checked, the filter matches on name.
                For i = 0 To PayCats.Count - 1
                    If PayCats(i).Name.ToUpper.Contains(txtFilter.Text.ToUpper) Then
                        lvwPayCats.Items.Add(PayCats(i).ID).SubItems.Add(PayCats(i).Name)
                    End If
                Next i
            End If
        End If
    End Sub

    Private Sub CopyID(ByVal sender As Object, ByVal e As EventArgs) Handles lvwPayCats.DoubleClick
        Dim Temptext As String
        If lvwPayCats.SelectedItems.Count > 0 Then
            ' Copies the row as "ID: Name".
            Temptext = lvwPayCats.SelectedItems(0).Text & ": " & lvwPayCats.SelectedItems(0).SubItems(1).Text
            Clipboard.SetText(Temptext)
        Else
            MessageDialogs.MessageBoxCompat.ShowMessage(Me, "No Pay Category selected", MsgBoxStyle.OkOnly, Nothing)
        End If
    End Sub
End Class
End Namespace
