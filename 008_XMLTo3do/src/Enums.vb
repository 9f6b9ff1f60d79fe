''' <summary>
''' Three integer-backed enumerations each number their named values upward from zero, for messages,
''' timer commands and vertex processing.
''' </summary>
Public Enum ApplicationMessage As Integer
    None = 0
    ApplicationMustExit = 1
    WarnSwitchToRef = 2
End Enum

Public Enum DirectXTimer As Integer
    Reset = 0
    Start = 1
    [Stop] = 2
    Advance = 3
    GetAbsoluteTime = 4
    GetApplicationTime = 5
    GetElapsedTime = 6
End Enum

Public Enum VertexProcessingType As Integer
    Software = 0
    Mixed = 1
    Hardware = 2
    PureHardware = 3
End Enum
