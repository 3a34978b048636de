''' <summary>
''' Represents Queue Length Changed Way
''' </summary>
''' <remarks></remarks>
Public Enum QUEUE_LENGTH_CHANGE_ENUM
    ABSOLUTE = 1
    RELATIVE = -1
End Enum
