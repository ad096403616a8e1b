Imports WelroDex

Namespace PayrollPrinting
Partial Class PrintOptionsForm
    Inherits RosterPrinting.RosterPrintForm

End Class
End Namespace
