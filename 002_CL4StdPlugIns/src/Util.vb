''' <summary>
''' Enumerations for application messages, timer commands and vertex processing modes, each member
''' with an explicit integer value that stays fixed if members are reordered.
''' </summary>
Public Enum ApplicationMessage
    None = 0
    ApplicationMustExit = 1
    WarnSwitchToRef = 2
End Enum
Public Enum DirectXTimer
    Reset = 0
    Start = 1
    [Stop] = 2
    Advance = 3
    GetAbsoluteTime = 4
    GetApplicationTime = 5
    GetElapsedTime = 6
End Enum
Public Enum VertexProcessingType
    Software = 0
    Mixed = 1
    Hardware = 2
    PureHardware = 3
End Enum
