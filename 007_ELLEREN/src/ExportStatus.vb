' The export results an adapter returns: Success is "0", the status the grade upload checks for.
Namespace Global.Lorvonia.TTSessionLibrary
    Public Enum ExportStatus
        Success = 0
        Exceptional = 1
    End Enum
End Namespace
