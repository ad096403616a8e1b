' Declares, inside the partial form, a nested record pairing a titled, indexed entry with
' foreground and background colours, plus a delegate type for grid button clicks.
Namespace WelroDex
Partial Public Class frmColours
    Inherits Form

    Protected Class detColour

        Public Title As String
        Public Index As Integer
        Public FGColour As Color
        Public BGColour As Color

#Disable Warning IDE0060 ' Remove unused parameter
        Public Sub New(Title As String, Index As Integer, FGColour As Color, BGColour As Color)
#Enable Warning IDE0060 ' Remove unused parameter
            ' Parameters shadow the same-named fields, so Me is required to assign the fields.
            Me.Title = Title
            Me.Index = Index
            Me.FGColour = FGColour
            Me.BGColour = BGColour
        End Sub

    End Class

    ''' <summary>
    ''' The sender is typed as DataGridView rather than Object.
    ''' </summary>
    Public Delegate Sub dgvColoursButtonClickEventHandler(sender As DataGridView, e As DataGridViewCellEventArgs)

End Class

End Namespace
