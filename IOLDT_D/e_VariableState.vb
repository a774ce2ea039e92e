''' <summary>
''' State of a parameter value: empty (none), initial (the IODD's default), data_base (from the
''' project), changed (edited, not yet written), synchronized_with_device (read or written), read_error,
''' write_error (Err holds the IO-Link error code).
''' </summary>
Public Enum e_VariableState
    empty = 0
    initial = 1
    data_base = 2
    changed = 3
    synchronized_with_device = 4
    read_error = 5
    write_error = 6
End Enum
