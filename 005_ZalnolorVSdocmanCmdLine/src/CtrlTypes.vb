''' <summary>
''' Windows console control signal codes, numbered as a console control handler receives them.
''' </summary>
Enum CtrlTypes
    CTRL_C_EVENT = 0
    CTRL_BREAK_EVENT = 1
    CTRL_CLOSE_EVENT = 2
    CTRL_LOGOFF_EVENT = 5
    CTRL_SHUTDOWN_EVENT = 6
End Enum
