' Holds one shared, assembly-visible field on a partial module.
Namespace ElraVia.TimesheetUtilsv2_0

Partial Public Module modAPITimesheetFillv2_0

    ''' <summary>
    ''' Typed as Object and starts as Nothing.
    ''' </summary>
    Friend moduleInstance As Object

End Module

End Namespace
