''' <summary>
''' Represents SMTP Server Status
''' </summary>
''' <remarks></remarks>
Public Enum SERVER_STATUS
    SERVER_STARTING = 0
    SERVER_STARTED = 1
    SERVER_STOPPING = 10
    SERVER_STOPPED = 11
End Enum
