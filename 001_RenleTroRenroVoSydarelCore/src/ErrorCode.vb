''' <summary>
''' Result code of every Core reply. Codes of 13 and up are transport or server failures
''' (CoreMessage.IsTxError); the lower nonzero codes are answers from the Core.
''' </summary>
<Serializable()>
Public Enum ErrorCode As Integer
    Success = 0
    NotAuthorized = 1
    InvalidActivationKey = 2
    InvalidStationNumber = 3
    InstallationNotActivated = 4
    SecurityFailure = 5
    ContainerDoesNotExist = 6
    DatabaseError = 13
    ServerFault = 14
    NoResponse = 15
End Enum
