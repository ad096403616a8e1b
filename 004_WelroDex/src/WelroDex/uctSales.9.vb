' Stores one edited sales figure into the in-memory roster model, keyed by day and department, as
' either a projected or an override actual value.
Imports System.Data.SqlClient
Imports System.Web
Imports _2_1_Entities = ObsaTo.Entities
Imports _2_1_Params = ObsaTo.Params
Imports _2_1_Core = ObsaTo.Core
Imports _2_1_Enums = ObsaTo.Enums

Namespace WelroDex
Partial Public Class uctSales
    Inherits System.Windows.Forms.UserControl
#Region " Instance Variables "

#End Region

#Region "v2_1 code - updated to use new APIs (old code does not support editing sales figures)"
    ''' <summary>
    ''' Column is a day offset from the roster start date, so Column 0 is RosterDate itself and
    ''' Column 3 is three days later. Value replaces whatever figure that day and department held.
    ''' </summary>
    Private Sub SaveData(ByVal DepartmentName As String, ByVal Column As Integer, ByVal Value As Double, ByVal ActualSales As Boolean)

        ' False sends Value to ProjectedSales. True sends it to OverrideActualSales.
        If ActualSales = False Then
            'Projected sales
            mRosterAPIv2_0.Days.Item(App.RosterHelpers.RosterDate.AddDays(Column)).DepartmentInfo.Item(DepartmentName).ProjectedSales = Value
        Else
            'Actual sales
            If DepartmentName = StringTable.StringTable.GetMessageText(189624) Then
                ' This department is looked up by the same message-table text that it was matched
                ' against.
                mRosterAPIv2_0.Days.Item(App.RosterHelpers.RosterDate.AddDays(Column)).DepartmentInfo.Item(StringTable.StringTable.GetMessageText(189624)).OverrideActualSales = Value
            Else
                ' Any other department is looked up by the name passed in.
                mRosterAPIv2_0.Days.Item(App.RosterHelpers.RosterDate.AddDays(Column)).DepartmentInfo.Item(DepartmentName).OverrideActualSales = Value
            End If

        End If


    End Sub

#End Region


End Class
End Namespace
