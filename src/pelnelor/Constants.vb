Option Explicit On

''' <summary>
''' Server states as TrayApp's tray menu reads them from iCurrentState, which holds the
''' CURRENTSTATE_* value of the server's last CurrentState event.
''' </summary>
Public Enum States
    MEServerStarting = CURRENTSTATE_INITIALIZING
    AllOffline = CURRENTSTATE_IDLE
    TestState = CURRENTSTATE_PAUSED
    CompletelyOff = CURRENTSTATE_SHUTDOWN
    MEServerRunning = CURRENTSTATE_ALIVE
End Enum

''' <summary>
''' Operating system families returned by TrayApp.GetOSType, numbered as the OS_TYPE_*
''' constants of Module1.
''' </summary>
Public Enum OSType
    WinNT = OS_TYPE_NT4
    Win98 = OS_TYPE_W98
    Win95 = OS_TYPE_W95
    WinMe = OS_TYPE_WMe
    Win2000 = OS_TYPE_W2000
    WinXP_Vista = OS_TYPE_WXP
End Enum

''' <summary>
''' Result codes of the wrappers: 123321 when the server gave no answer, 0 for success.
''' </summary>
Public Module ErrorCodes
    Public Const INT_ERROR_UNDEFINED As Integer = VARIABLE_INTEGER_INITIALVALUE
    Public Const EC_SUCCESS As Integer = 0
End Module
