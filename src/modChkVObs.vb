' Declares private module-level state, visible to every partial declaration of this module.
Partial Module modChkVObs
    Private cl As Boolean
    Private cm As String()
End Module
