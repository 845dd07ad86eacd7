''' <summary>
''' The status codes of the remote result requests, in the vision server's error codes.
''' </summary>
Public Enum RStatus
    VSERR_NO_ERROR = PVCOMM.VisionServer.ErrorCodes.Success
    VSERR_INVALID_PROCESS_NAME = PVCOMM.VisionServer.ErrorCodes.UnknownProcessName
    VSERR_INVALID_OBJECT_RESULT = PVCOMM.VisionServer.ErrorCodes.IndexOutOfRange
    VSERR_CAMERA = PVCOMM.VisionServer.ErrorCodes.AcquireFailed
    VSERR_SYSTEM = PVCOMM.VisionServer.ErrorCodes.UnknownError
End Enum

''' <summary>
''' The status the vision library's calls return: 0 or more is success, below 0 a failure.
''' </summary>
Public Enum vsErrorType
    VsStsNoErr = 0
End Enum
