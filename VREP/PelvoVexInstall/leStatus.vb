''' <summary>
''' Phases of an update, in the order frmInstall.Instaluj finishes them; a new status file starts
''' at None.
''' </summary>
Public Enum leStatus
    None
    Copy
    Deleted
    Instaled
End Enum
