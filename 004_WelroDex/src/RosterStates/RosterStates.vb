Namespace RosterStates
''' <summary>
''' Set while a roster period loads: cleared before the load starts, set when the load was
''' stopped, so the editor gives up on the rest of its setup.
''' </summary>
Friend Module LoadStatus
    Public IsReady As Boolean
End Module

''' <summary>
''' Set when generating a roster from the salon data failed, so the failure is known after the
''' editor has returned.
''' </summary>
Friend Module AutoRosterState
    Public IsReady As Boolean
End Module
End Namespace
