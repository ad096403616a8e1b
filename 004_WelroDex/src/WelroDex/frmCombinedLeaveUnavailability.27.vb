Imports C1.Win.C1FlexGrid
Imports SolriNia
Imports ObsaTo
Imports System.ServiceModel
Imports C1.C1Zip
Imports GlobalsNameSpace.modGeneral

Namespace WelroDex
Partial Public Class frmCombinedLeaveUnavailability
    Inherits System.Windows.Forms.Form
    Implements Global.Availability.Dialogs.AvailabilityForm.AvailabilityUpdater

    ''' <summary>
    ''' Tag on each grid row, linking it to its leave item and availability entry by index.
    ''' </summary>
    Public Class clsTag
        Public ItemIndex As Integer
        Public AvailabilityIndex As Integer
        Public Sub New(ByVal ItemIndex As Integer, ByVal AvailabilityIndex As Integer)
            ' Parameters share the field names, so Me. is needed to set the fields.
            Me.ItemIndex = ItemIndex
            Me.AvailabilityIndex = AvailabilityIndex
        End Sub
    End Class

    ''' <summary>
    ''' The sort orders of the leave and availability grids, and the work the progress dialog runs
    ''' when the portal's queued commands are sent.
    ''' </summary>
    Private NotInheritable Class PortalLeaveCallbacks
        Public Shared ReadOnly Instance As New PortalLeaveCallbacks

        ''' <summary>
        ''' Within each staff entry the highest availability index comes first, so removing an entry
        ''' leaves the indices still to be removed in place.
        ''' </summary>
        Public Function CompareRowsByAvailabilityIndex(ByVal x As Row, ByVal y As Row) As Integer
            Dim first As clsTag = DirectCast(x.UserData, clsTag)
            Dim second As clsTag = DirectCast(y.UserData, clsTag)
            If first.ItemIndex <> second.ItemIndex Then Return first.ItemIndex.CompareTo(second.ItemIndex)
            Return second.AvailabilityIndex.CompareTo(first.AvailabilityIndex)
        End Function

        ''' <summary>
        ''' The last grid row first, so removing a row leaves the rows still to be removed in place.
        ''' </summary>
        Public Function CompareRowsByIndex(ByVal x As Row, ByVal y As Row) As Integer
            Return y.Index.CompareTo(x.Index)
        End Function

        Public Function CompareRowsByIndexCopy(ByVal x As Row, ByVal y As Row) As Integer
            Return CompareRowsByIndex(x, y)
        End Function

        Public Function CompareLeaveDatesByDate(ByVal x As clsLeaveDates.clsLeaveDate, ByVal y As clsLeaveDates.clsLeaveDate) As Integer
            Return x.getDateOfLeave.CompareTo(y.getDateOfLeave)
        End Function

        Public Function CompareSplitsByStart(ByVal x As clRoster.clSplit, ByVal y As clRoster.clSplit) As Integer
            Return clRoster.SplitComparitor(x, y)
        End Function

        Public Sub RunBatchCommandsFirst()
            modSportal.ProcessBatchCommands()
        End Sub
    End Class

End Class
End Namespace
