' Nests in the report form a holder pairing a foreground and background color.
Imports C1.Win.C1FlexGrid
Imports ObsaTo.Core

Namespace WelroDex
Partial Public Class frmRGTimeSheetHoursByDate
    Inherits frmRGBaseReport

    Class DeptColor
        Public Forecolor As Color
        Public Backcolor As Color
        ''' <summary>
        ''' Starts as white text on black.
        ''' </summary>
        Public Sub New()
            Backcolor = Color.Black
            Forecolor = Color.White
        End Sub
    End Class

End Class
End Namespace
