Namespace Availability.Dialogs
    Partial Friend Class AvailabilityForm

        Friend Shared Function GetRadioAnyTime(ByVal target As Object) As RadioButton
            Return DirectCast(target, AvailabilityForm)._radAnyTime
        End Function

        ''' <summary>The icon beside "available" entries and legends.</summary>
        Friend Shared Function GetCheckIcon() As Image
            Return AppResources.ImageResources.check_16_icon
        End Function

        ''' <summary>The icon beside "not available at all" entries and legends.</summary>
        Friend Shared Function GetDeleteIcon() As Image
            Return AppResources.ImageResources.Deleteicon16
        End Function

    End Class
End Namespace
