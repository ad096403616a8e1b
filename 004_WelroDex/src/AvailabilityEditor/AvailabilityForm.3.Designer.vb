Namespace AvailabilityEditor
Partial Class AvailabilityForm
    Inherits System.Windows.Forms.Form

End Class
End Namespace
