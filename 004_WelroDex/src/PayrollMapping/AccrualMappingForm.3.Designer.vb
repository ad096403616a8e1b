Namespace PayrollMapping
Partial Class AccrualMappingForm
    Inherits System.Windows.Forms.Form

End Class
End Namespace
