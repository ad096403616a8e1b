' Declares two callback signatures on a partial user control, one for a picked date and one for a
' picked tab.
Imports WelroDex.NewLook
Imports C1.Win.C1FlexGrid
Imports System.ServiceModel
Imports System.ServiceModel.Description

Namespace WelroDex
Partial Friend Class uctPays
    Inherits UserControl

    ''' <summary>
    ''' Both the day and the date reach the handler as text, not as a Date value.
    ''' </summary>
    Public Delegate Sub DateSelectedHandler(DayText As String, DateText As String)
    Public Delegate Sub TabSelectedHandler(TabIndex As Integer)
End Class
End Namespace
