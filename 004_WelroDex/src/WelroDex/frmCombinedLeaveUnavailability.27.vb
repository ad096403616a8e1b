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

End Class
End Namespace
