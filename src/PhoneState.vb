''' <summary>
''' The line states that PhoneButton displays; Ring times back to HookOn.
''' </summary>
Public Enum PhoneState As Integer
    Unknown = 0
    NoLine = 1
    NoDevice = 2
    HookOff = 3
    HookOn = 4
    Ring = 5
End Enum
