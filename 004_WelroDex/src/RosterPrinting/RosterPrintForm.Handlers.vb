Namespace RosterPrinting
Partial Friend Class RosterPrintForm

    ' The callers' hooks into the print options. The roster callback rebuilds the print data when
    ' the layout or departments change (PrintSettings); the page callback refreshes it for the
    ' page view (PreviewState); print requests are answered through the PageLayout event.

    Public Sub AddRosterChangedHandler(ByVal handler As ExportHandler)
        PrintSettings = DirectCast([Delegate].Combine(PrintSettings, handler), ExportHandler)
    End Sub

    Public Sub RemoveRosterChangedHandler(ByVal handler As ExportHandler)
        PrintSettings = DirectCast([Delegate].Remove(PrintSettings, handler), ExportHandler)
    End Sub

    Public Sub AddPageChangedHandler(ByVal handler As PageChangedHandler)
        PreviewState = DirectCast([Delegate].Combine(PreviewState, handler), PageChangedHandler)
    End Sub

    Public Sub RemovePageChangedHandler(ByVal handler As PageChangedHandler)
        PreviewState = DirectCast([Delegate].Remove(PreviewState, handler), PageChangedHandler)
    End Sub

    Public Sub AddPrintRequestHandler(ByVal handler As PrintRequestHandler)
        AddHandler PageLayout, handler
    End Sub

    Public Sub RemovePrintRequestHandler(ByVal handler As PrintRequestHandler)
        RemoveHandler PageLayout, handler
    End Sub

End Class
End Namespace
