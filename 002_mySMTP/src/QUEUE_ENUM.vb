''' <summary>
''' Represents which queue
''' </summary>
''' <remarks></remarks>
Public Enum QUEUE_ENUM
    REMOTE_QUEUE = 1
    RETRY_QUEUE = 2
    BAD_QUEUE = 3
    UNKNOWN_QUEUE = 99
End Enum
